Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.IO
Imports CyraVik
Imports CyraVik.Common.Framework

''' <summary>
''' Converts shapes on the active slide from the older add-in format, then re-syncs dates, layout
''' and dependency lines with the chosen project files.
''' </summary>
Public Class frmOldVersionConverterWizard

#Region "Declare Properties and Variables"
    Public SuccessfulConversion As Boolean = False
#End Region

#Region "Load Form"
    Private Sub frmOldVersionConverterWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Populate combo boxes for mapping
        ComboBoxPopulator.PopulateMSPMatchingOptions(Me.cboMatchField)
        ComboBoxPopulator.PopulateMSPTaskTypeFields(Me.cboCodeField)

        'On load, try to pre-fill combo boxes by defaulting to the custom 
        '   document properties which may or may not exist (if nothing exists,
        '   then nothing will be filled in)
        Me.cboMatchField.Text = PPTUtilities.GetCustomDocumentProperty("MSProjectMatch")
        ' Stored property values use older spellings, so they are mapped to the option text the
        ' combo box accepts.
        If Me.cboMatchField.Text = "UniqueID" Then Me.cboMatchField.Text = "Unique ID"
        If Me.cboMatchField.Text = "Category + UniqueID" Then Me.cboMatchField.Text = "Category + Unique ID"
        Me.cboCodeField.Text = PPTUtilities.GetCustomDocumentProperty("InteriorColor")
        ' A stored "None" has no matching option and is shown as "Auto".
        If Me.cboCodeField.Text = "None" Then Me.cboCodeField.Text = "Auto"

        'If there is a project file active, then add it to the list of project files shown
        If MSPUtilities.GetActiveProjectFileName() <> "" Then
            Me.lstPrjFiles.Items.Add(MSPUtilities.GetActiveProjectFileName())
        End If
    End Sub
#End Region

#Region "Control Behavior"
    'Input control for combo boxes
    Private Sub cboBox_TextChanged(sender As Object, e As EventArgs) Handles cboMatchField.TextChanged, cboCodeField.TextChanged
        InputValidation.CheckComboBoxIsValidOption(DirectCast(sender, ComboBox), True)
        ' Any text-based match option forces "Auto" and locks the code field until a non-text
        ' option is picked.
        If Me.cboMatchField.Text.Contains("Text") Then
            'You should only be using auto to code shape types if you are matching based on text
            Me.cboCodeField.Text = "Auto"
            Me.cboCodeField.Enabled = False
        Else
            Me.cboCodeField.Enabled = True
        End If
    End Sub

    'Browse button
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        ' Browsing replaces the list rather than adding to it.
        Me.lstPrjFiles.Items.Clear()
        ' Only "Category + Unique ID" allows several project files. Every other option takes
        ' exactly one.
        If Me.cboMatchField.Text = "Category + Unique ID" Then
            'browse for multiple project files
            Dim prj() As String = MSPUtilities.BrowseForProjectFiles()
            For i = 0 To UBound(prj)
                Me.lstPrjFiles.Items.Add(prj(i))
            Next
        Else
            'browse for a single project
            Me.lstPrjFiles.Items.Add(MSPUtilities.BrowseForProjectFile())
        End If
    End Sub

    'Convert button
    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        'Declare some variables
        Dim prj(Me.lstPrjFiles.Items().Count() - 1) As String
        Dim MSP As MSPUpdater = Nothing

        'Validate inputs
        If Not InputIsOkay() Then
            MsgBox("Invalid input. Please try again.", vbCritical, "BRASATEC Presentation Professional")
            Exit Sub
        End If

        ' Opens an undo entry before any shape is changed.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        'Fill in prj() array
        For i = 0 To Me.lstPrjFiles.Items().Count() - 1
            prj(i) = CStr(Me.lstPrjFiles.Items.Item(i))
        Next
        'Begin conversion
        Dim convert As New OldVersionConverter(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), Me.cboMatchField.Text, Me.cboCodeField.Text, prj)
        convert.ConvertTimeline()
        convert.ConvertLegendShapes()
        convert.ConvertTaskShapes()

        'See if we had an error while doing the first pass.
        'This is done because we don't want the second pass to break the pres
        If convert.ConverterError Then
            ' Returns with the form still open and SuccessfulConversion still False.
            Exit Sub
        End If

        'Passed the first pass, so complete the second pass
        Dim MinDate As Date = Date.MaxValue
        Dim MaxDate As Date = Date.MinValue

        'Only complete the second pass if there are still old version shapes left on the slide
        '   Why you might ask? Consider a pres that was made with PPTP 7 from scratch, and
        '   then opened in this version for editing (converted old version properties to new version,
        '   added additional timeline, some additional task/legend shapes, and then saved).
        '   When they open it here, we would not want to complete the second pass, because our conversion
        '   from the first pass should be complete. If we do the second pass, then we can lose important
        '   info added when it was saved in this version and not exist in the older converted shape props.
        If OldVersionConverter.OldVersionShapesExistOnSlide(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Then
            convert.ConvertTaskShapes()
        End If

        ' Each file updates the dates of its own shapes. The timeline then covers the union of all
        ' file ranges.
        For i = 0 To UBound(prj)
            'Initialize MSPUpdater and get date range
            If Me.cboCodeField.Text = "Auto" Then
                ' Passing no advanced options leaves task types unchanged by any project field.
                MSP = New MSPUpdater(MSPUtilities.SetProjectObject(prj(i)), "", Nothing)
            Else
                Dim optAdv As New MSPUpdateAdvancedOptions
                optAdv.TaskTypeCodeField = Me.cboCodeField.Text
                optAdv.UpdateTaskTypes = True
                MSP = New MSPUpdater(MSPUtilities.SetProjectObject(prj(i)), "", optAdv)
            End If
            If Me.cboMatchField.Text = "Category + Unique ID" Then
                ' Each file's category is set so its shapes are matched on category plus unique
                ' ID.
                MSP.Category = MSPUtilities.GetProjectCategory(MSPUtilities.SetProjectObject(prj(i)))
            End If

            MSP.UpdateAllShapesDatesToMSP(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())

            If MSP.MinStart < MinDate Then MinDate = MSP.MinStart
            If MSP.MaxFinish > MaxDate Then MaxDate = MSP.MaxFinish
        Next

        'Verify timeline and shape layouts and resize/reposition shapes if necessary
        If IsNothing(MSP) = False Then
            Task.CheckTimelineAndAdjustShapes(MSP.Pres, MSP.SlideID, MinDate, MaxDate)
        End If

        ' Runs after all shapes are moved and resized, so lines attach to their final positions.
        Dependencies.ReconnectDependencyLines(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        MsgBox("Conversion complete. Thanks for using BRASATEC Presenation Professional!", vbInformation, "Presentation Professional")

        ' Set only when every step completes. Callers read it after the form closes.
        Me.SuccessfulConversion = True

        Me.Close()

    End Sub

    Private Function InputIsOkay() As Boolean
        Dim retVal As Boolean = True

        ' All three checks run, and any single failure rejects the input.
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboMatchField, True) Then retVal = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboCodeField, True) Then retVal = False
        If Me.lstPrjFiles.Items().Count() < 1 Then retVal = False

        Return retVal

    End Function

    'Cancel button
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnMatchFieldWhatsThis_Click(sender As Object, e As EventArgs) Handles btnMatchFieldWhatsThis.Click
        System.Diagnostics.Process.Start("https://help.example/helpandsuport/pptpro/advanced_import_option__project_field_used_to_match_powerpoint_shapes.htm?ms=AA%3D%3D&st=MA%3D%3D&sct=MA%3D%3D&mw=NDgw")
    End Sub
    Private Sub cboCodeFieldWhatsThis_Click(sender As Object, e As EventArgs) Handles cboCodeFieldWhatsThis.Click
        System.Diagnostics.Process.Start("https://help.example/helpandsuport/pptpro/advanced_import_options__project_field_used_to_code_task_types.htm?ms=AA%3D%3D&st=MA%3D%3D&sct=MA%3D%3D&mw=NDgw")
    End Sub
#End Region

End Class
