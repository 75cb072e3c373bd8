Imports CyraVik.Common.Application
Imports CyraVik.Common.Registry

''' <summary>
''' Holds every stored default for the add-in; a new instance reads legend settings from the
''' registry and builds each other default object.
''' </summary>
Public Class PresentationProDefaultSettings
       ''' <summary>
       ''' Used to hold an array of reference milestone default setting objects.
       ''' </summary>
       Private _refMilestoneDefaultsArray() As RefMilestoneDefaultSettings = New RefMilestoneDefaultSettings(2) {}
	''' <summary>
	''' Three slots, filled in the constructor as Baseline, Deadline and Other. A replacement
	''' array needs a non-Nothing element in every slot, since the lookup reads ReferenceType on
	''' each one.
	''' </summary>
	Public Property ReferenceMilestoneDefaultsArray As RefMilestoneDefaultSettings()
		Get
			Return _refMilestoneDefaultsArray
		End Get
		Set(value As RefMilestoneDefaultSettings())
			_refMilestoneDefaultsArray = value
		End Set
	End Property
       ''' <summary>
       ''' Used to hold an array of reference Task default setting objects.
       ''' </summary>
       Private _refTaskDefaultsArray() As RefTaskDefaultSettings = New RefTaskDefaultSettings(1) {}
	''' <summary>
	''' Two slots only, Baseline and Other; there is no Deadline entry for tasks.
	''' </summary>
	Public Property ReferenceTaskDefaultsArray As RefTaskDefaultSettings()
		Get
			Return _refTaskDefaultsArray
		End Get
		Set(value As RefTaskDefaultSettings())
			_refTaskDefaultsArray = value
		End Set
	End Property

       ''' <summary>
       ''' Used to hold an array of Legend default setting objects.
       ''' </summary>
       Private _legendDefaultsArray() As LegendDefaultSettings
       Public Property LegendDefaultsArray As LegendDefaultSettings()
           Get
               Return _legendDefaultsArray
           End Get
           Set(value As LegendDefaultSettings())
               _legendDefaultsArray = value
           End Set
       End Property
       ''' <summary>
       ''' Property that returns a specific Legend Defaults object from the LegendDefaultsArray array.
       ''' </summary>
       ''' <param name="LegendType">The Legend Object to be returned.</param>
       ''' <returns>Returns the Legend Type of LegendDefaultSetting that was requested.</returns>
       Default Public ReadOnly Property LegendDefaults(LegendType As String) As LegendDefaultSettings
           Get
               ' Scans the whole array, so if two entries share a LegendType the later one wins;
               ' no match gives Nothing.
               Dim i As Integer
               Dim tempLegendDefaults As LegendDefaultSettings = Nothing
               For i = 0 To UBound(_legendDefaultsArray)
                   If _legendDefaultsArray(i).LegendType = LegendType Then
                       tempLegendDefaults = _legendDefaultsArray(i)
                   End If
               Next
               Return tempLegendDefaults
           End Get
       End Property

       ''' <summary>
       ''' Property that returns a specific Reference Milestone Defaults object from the ReferenceMilestonedefaultsArray array.
       ''' </summary>
       ''' <param name="RefType">The Reference Milestone type object to be returned.</param>
       ''' <returns>Returns the Reference Milestone type of ReferenceMilestonedefaultsSetting that was requested.</returns>
       Public ReadOnly Property ReferenceMilestoneDefaults(RefType As TaskReferenceType) As RefMilestoneDefaultSettings
           Get
               ' Same rule as the legend lookup: the last match wins and an absent type gives
               ' Nothing.
               Dim i As Integer
               Dim tempRefMilestoneDefaults As RefMilestoneDefaultSettings = Nothing
               For i = 0 To UBound(_refMilestoneDefaultsArray)
                   If _refMilestoneDefaultsArray(i).ReferenceType = RefType Then
                       tempRefMilestoneDefaults = _refMilestoneDefaultsArray(i)
                   End If
               Next
               Return tempRefMilestoneDefaults
           End Get
       End Property

       ''' <summary>
       ''' Property that returns a specific Reference Task Defaults object from the ReferenceTask array.
       ''' </summary>
       ''' <param name="RefType">The Reference Task type object to be returned.</param>
       ''' <returns>Returns the Reference Task type of ReferenceTaskSetting that was requested.</returns>
       Public ReadOnly Property ReferenceTaskDefaults(RefType As TaskReferenceType) As RefTaskDefaultSettings
           Get
               ' Asking for Deadline returns Nothing, because only Baseline and Other are
               ' created.
               Dim i As Integer
               Dim tempRefTaskDefaults As RefTaskDefaultSettings = Nothing
               For i = 0 To UBound(_refTaskDefaultsArray)
                   If _refTaskDefaultsArray(i).ReferenceType = RefType Then
                       tempRefTaskDefaults = _refTaskDefaultsArray(i)
                   End If
               Next
               Return tempRefTaskDefaults
           End Get
       End Property

       ''' <summary>
       ''' Used to hold the MSP Import arguments default settings object.
       ''' </summary>
       Public MSPImportDefaults As MSPImportDefaultSettings

       ''' <summary>
       ''' Used to hold the timeline default settings object.
       ''' </summary>
       Public TimelineDefaults As TimelineDefaultSettings

       ''' <summary>
       ''' Used to hold the task default settings object.
       ''' </summary>
       Public TaskDefaults As TaskDefaultSettings

       ''' <summary>
       ''' Used to hold the Swimlane default settings object.
       ''' </summary>
       Public SwimlaneDefaults As SwimlaneDefaultSettings

       ''' <summary>
       ''' Used to hold the ProgressBar default settings object.
       ''' </summary>
       Public ProgressBarDefaults As ProgressbarDefaultSettings

       ''' <summary>
       ''' Used to hold the Status Line default settings object.
       ''' </summary>
       Public StatusLineDefaults As StatusLineDefaultSettings

       ''' <summary>
       ''' Used to hold the Advanced default settings object.
       ''' </summary>
       Public AdvancedDefaults As AdvancedDefaultSettings

       ''' <summary>
       ''' Used as a temporary holder for all of the legend types that are created during MSP import.
       ''' </summary>
       Private _tempLegendTypes() As String

       ''' <summary>
       ''' Number of entries in _tempLegendTypes, and the index the next added type goes to.
       ''' </summary>
       Private _arrCount = 0

       Public Sub New()
		' Both registry paths exist before any legend reads its values.
		RegistryHelper.CreateRegistryPath("Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings").Close()
		RegistryHelper.CreateRegistryPath($"{Globals.PresentationPro.BRASATECApp.BaseRegistryPath}\Default Settings\Default Legend Settings").Close()

           Dim i As Integer
           Dim LegendTypes() As String = LegendDefaultSettings.LegendTypesArray
           
		' One entry per built-in type, with names trimmed; each entry loads its stored values
		' straight away.
		For i = 0 To UBound(LegendTypes)
			ReDim Preserve _legendDefaultsArray(i)
			_legendDefaultsArray(i) = New LegendDefaultSettings(Trim(LegendTypes(i)))
			_legendDefaultsArray(i).GetRegistryKeyValues()
		Next

           _refMilestoneDefaultsArray(0) = New RefMilestoneDefaultSettings(TaskReferenceType.Baseline)
           _refMilestoneDefaultsArray(1) = New RefMilestoneDefaultSettings(TaskReferenceType.Deadline)
           _refMilestoneDefaultsArray(2) = New RefMilestoneDefaultSettings(TaskReferenceType.Other)

           _refTaskDefaultsArray(0) = New RefTaskDefaultSettings(TaskReferenceType.Baseline)
           _refTaskDefaultsArray(1) = New RefTaskDefaultSettings(TaskReferenceType.Other)


           MSPImportDefaults = New MSPImportDefaultSettings
           ' Must run after MSPImportDefaults is created, since it reads and rewrites that
           ' object's fields.
           FourPointTwoUpdateAdjustment()

           TimelineDefaults = New TimelineDefaultSettings
           TaskDefaults = New TaskDefaultSettings
           SwimlaneDefaults = New SwimlaneDefaultSettings
           ProgressBarDefaults = New ProgressbarDefaultSettings
		StatusLineDefaults = New StatusLineDefaultSettings
		AdvancedDefaults = New AdvancedDefaultSettings
	End Sub

       ''' <summary>
       ''' Moves old import settings whose "other" reference fields name baseline or deadline
       ''' fields onto Start1/Finish1 and the dedicated flags. Case is ignored, and names match
       ''' with or without the space. Fields read here must not be Nothing; a second run changes
       ''' nothing.
       ''' </summary>
       Public Sub FourPointTwoUpdateAdjustment()
           ''If they are running a 4.1 import applications
           If MSPImportDefaults.OtherRefTaskStartField.ToLower = "baseline start" Or MSPImportDefaults.OtherRefTaskStartField.ToLower = "baselinestart" Or
               MSPImportDefaults.OtherRefTaskFinishField.ToLower = "baseline finish" Or MSPImportDefaults.OtherRefTaskFinishField.ToLower = "baselinefinish" Then
               ' Both fields are replaced even if only one matched. For example, a start field of
               ' "Baseline Start" with AddOtherRefTasks True ends as Start1/Finish1,
               ' AddBaselineRefTasks True and AddOtherRefTasks False.
               MSPImportDefaults.OtherRefTaskStartField = "Start1"
               MSPImportDefaults.OtherRefTaskFinishField = "Finish1"
               If MSPImportDefaults.AddOtherRefTasks = True Then
                   MSPImportDefaults.AddBaselineRefTasks = True
                   MSPImportDefaults.AddOtherRefTasks = False
               End If
           End If

           If MSPImportDefaults.OtherRefMSDateField.ToLower = "baseline start" Or MSPImportDefaults.OtherRefMSDateField.ToLower = "baseline finish" Or
               MSPImportDefaults.OtherRefMSDateField.ToLower = "baselinestart" Or MSPImportDefaults.OtherRefMSDateField.ToLower = "baselinefinish" Then
               MSPImportDefaults.OtherRefMSDateField = "Finish1"
               If MSPImportDefaults.AddOtherRefMilestones = True Then
                   MSPImportDefaults.AddBaselineRefMSs = True
                   MSPImportDefaults.AddOtherRefMilestones = False
               End If
           End If

           If MSPImportDefaults.OtherRefMSDateField.ToLower = "deadline" Then
               MSPImportDefaults.OtherRefMSDateField = "Finish1"
               If MSPImportDefaults.AddOtherRefMilestones = True Then
                   MSPImportDefaults.AddDeadlineRefMSs = True
                   MSPImportDefaults.AddOtherRefMilestones = False
               End If
           End If
       End Sub

       ''' <summary>
       ''' Used to create a new LegendDefaults and assigns it to the new slot in LegendDefaultsArray array.
       ''' </summary>
       ''' <param name="LegendName">The name of the new legend.</param>
       Public Sub AddNewLegendDefaults(LegendName As String)
           ' Built-in names, compared ignoring case, already exist from the constructor. A custom
           ' name added twice gets two entries, and the lookup returns the later one.
           If Not LegendDefaultSettings.LegendTypesArray.Contains(LegendName, StringComparer.CurrentCultureIgnoreCase) Then
               ReDim Preserve LegendDefaultsArray(UBound(LegendDefaultsArray) + 1)
               LegendDefaultsArray(UBound(LegendDefaultsArray)) = New LegendDefaultSettings(LegendName)
           End If
	End Sub

	''' <summary>
	''' Adds a new legend type in the TempLegendTypes array for later removal unless the user saves their changes.
	''' </summary>
	''' <param name="Type">The type of legend that needs to be added to the temp array.</param>
	Public Sub AddTempLegendType(Type As String)
		' Grows the array to _arrCount + 1 entries and writes to the last slot; duplicates are
		' kept.
		ReDim Preserve _tempLegendTypes(_arrCount)
		_tempLegendTypes(_arrCount) = Type
		_arrCount += 1
	End Sub

	''' <summary>
	''' Removes all of the legend types in the TempLegendTypes array from the registry.
	''' </summary>
	Public Sub RemoveTempLegendTypes()
		' Before any AddTempLegendType call the array is Nothing and UBound throws; the empty
		' Catch absorbs that, but any failed removal also skips the remaining types.
		Try
			Dim i As Integer
			For i = 0 To UBound(_tempLegendTypes)
				Globals.PresentationPro.Defaults(_tempLegendTypes(i)).RemoveLegendTypeFromRegistry()
			Next i
		Catch ex As Exception

		End Try
	End Sub

End Class
