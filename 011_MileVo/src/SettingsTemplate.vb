Imports Newtonsoft.Json
Imports CyraVik.Common.FileServices.FileHelper
Imports System.IO

''' <summary>
''' Saves, loads, lists and imports settings templates, which are JSON files in a folder under the
''' install directory.
''' </summary>
Public Class SettingsTemplate

    ''' <summary>
    ''' The same folder path is built inline in SerializeSettings, GetSettingsTemplates and
    ''' ImportSettingsTemplate, so keep all four in step.
    ''' </summary>
    Public Shared ReadOnly Property SettingsTemplatesPath
        Get
            Return Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates")
        End Get
    End Property

    ''' <summary>
    ''' Asks again until the name has no dot and no forward or back slash, then returns it with
    ''' .json added. A cancelled or blank entry returns an empty string.
    ''' </summary>
    Public Shared Function GetValidSettingsTemplateName() As String


        Dim enteredTemplateName As String
        Dim validTemplateName As Boolean

        Do
            enteredTemplateName = InputBox("Please enter a name for your settings template.", "Save Settings Template")

            If String.IsNullOrWhiteSpace(enteredTemplateName) Then Return String.Empty

            ' Or evaluates all three tests. Dots are refused so that the .json added below stays
            ' the only extension.
            If enteredTemplateName.Contains(".") Or
                enteredTemplateName.Contains(IO.Path.DirectorySeparatorChar) Or
                enteredTemplateName.Contains(IO.Path.AltDirectorySeparatorChar) Then

                validTemplateName = False

            Else

                validTemplateName = True

            End If

            If Not validTemplateName Then
                MsgBox("You did not enter a valid name for your settings template. Please make sure the name you enter does not contain any special charaters such as commas or backslashes.",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical,
                       "BRASATEC Presentation Pro")
            End If

        Loop While Not validTemplateName

        ' For example, Q3 plan becomes Q3 plan.json.
        Return $"{enteredTemplateName}.json"

    End Function

    ''' <summary>
    ''' Writes the whole current Defaults object as indented JSON. A blank or whitespace name does
    ''' nothing.
    ''' </summary>
    Public Shared Sub SerializeSettings(ByVal templateName As String)

        If Not String.IsNullOrWhiteSpace(templateName) Then

            'Create a new settings file
            Dim serializedSettings As String = JsonConvert.SerializeObject(Globals.PresentationPro.Defaults, Formatting.Indented)
            Dim templatesPath As String = Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates")

            If Not Directory.Exists(templatesPath) Then
                Directory.CreateDirectory(templatesPath)
            End If

            Dim settingsTemplatePath As String = String.Empty

            ' If GetSafePath rejects the name, nothing is written and the user is told why.
            If Not GetSafePath(templatesPath, templateName, settingsTemplatePath) Then
                MsgBox($"The template name '{templateName}' is not valid. Please make sure the name does not contain any special characters such as commas, periods, or backslashes.",
                       MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly,
                       "BRASATEC Presentation Professional")
                Exit Sub
            End If


            ' An existing template is only replaced after the user answers Yes. Answering No
            ' leaves the file untouched.
            If File.Exists(settingsTemplatePath) = False Then
                File.WriteAllText(settingsTemplatePath, serializedSettings)
            Else

                Dim response As MsgBoxResult = MsgBox(
                    $"The settings template with the name '{Path.GetFileNameWithoutExtension(settingsTemplatePath)}' already exists. Would you like to overwrite it?",
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation,
                    "BRASATEC Presentation Professional"
                    )

                If response = MsgBoxResult.Yes Then
                    File.Delete(settingsTemplatePath)
                    File.WriteAllText(settingsTemplatePath, serializedSettings)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' An unsafe path returns False before the registry is touched. After that point the file is
    ''' read and parsed before the default-settings subkeys are deleted, so a read or parse failure
    ''' returns False with those keys intact; a later failure returns False with them gone.
    ''' </summary>
    Public Shared Function DeSerializeSettingsTemplate(ByVal filePath As String) As Boolean

        If Not IsPathSafe(filePath) Then Return False

        Dim serializedSettings As String

        Try
            serializedSettings = System.IO.File.ReadAllText(filePath)
            ' Parsed without building the settings objects, whose setters write to the registry.
            Linq.JToken.Parse(serializedSettings)
        Catch ex As Exception
            Return False
        End Try

        ' This call sits outside the Try, so an exception from the registry deletes reaches the
        ' caller instead of becoming False.
        DeleteDefaultSettingsRegistryKeys()

        Try
            ' Defaults is replaced as a whole. Anything absent from the JSON comes from the new
            ' object rather than the previous settings.
            Globals.PresentationPro.Defaults = JsonConvert.DeserializeObject(Of PresentationProDefaultSettings)(serializedSettings)

            'To save memory and time...
            'We aren't serializing legend defaults to files. So, serialized legend defaults will have a null LegendType property and a null regkey variable.
            'So, for each legend default, call SavedRegistryValues to actually serialize the RegKey variable back to the legend type specific registry key
            'Then call AddLegendType to serialize the legend type from the RegKey neum Member back to the settings
            For LegendTemplateArrayIndex = 0 To UBound(Globals.PresentationPro.Defaults.LegendDefaultsArray) Step 1
                ' An empty array has UBound -1, so this loop and the two below skip it.
                Globals.PresentationPro.Defaults.LegendDefaultsArray(LegendTemplateArrayIndex).SaveRegistryValues()
                Globals.PresentationPro.Defaults.LegendDefaultsArray(LegendTemplateArrayIndex).AddLegendTypeToRegistry(Globals.PresentationPro.Defaults.LegendDefaultsArray(LegendTemplateArrayIndex).LegendType)
            Next

            'To save memory and execution time in the serialization of the milestone defaults arrays, we aren't serializing the registry key member for the milestone default objects. So we are going to manually save them to the registry
            For o As Integer = 0 To UBound(Globals.PresentationPro.Defaults.ReferenceMilestoneDefaultsArray) Step 1
                Globals.PresentationPro.Defaults.ReferenceMilestoneDefaultsArray(o).SaveSettingsToRegistry()
            Next

            'Do the same for the reference task default array
            For o As Integer = 0 To UBound(Globals.PresentationPro.Defaults.ReferenceTaskDefaultsArray) Step 1
                Globals.PresentationPro.Defaults.ReferenceTaskDefaultsArray(o).SaveSettingsToRegistry()
            Next

            ' True is only returned once all three arrays have been written back to the registry.
            Return True

        Catch ex As Exception
            ' A read, parse or registry write failure all come back as False, and the exception
            ' detail is dropped.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' The keys are cleared first because the settings classes read their values from the registry,
    ''' so a new object would otherwise report the old values.
    ''' </summary>
    Public Shared Sub RestorePresentationProDefaultSettings()

        DeleteDefaultSettingsRegistryKeys()
        Globals.PresentationPro.Defaults = New PresentationProDefaultSettings

    End Sub

    Private Shared Sub DeleteDefaultSettingsRegistryKeys()

        ' BaseRegistryPath carries the hive prefix, but CurrentUser takes paths relative to that
        ' hive. For example, HKEY_CURRENT_USER\Software\App becomes Software\App\Default Settings.
        Dim defaultSettingsRegPath As String = (Globals.PresentationPro.BRASATECApp.BaseRegistryPath & "\Default Settings").Replace("HKEY_CURRENT_USER\", "")

        'Remove the default advanced settings
        Dim settingsRegKeyPath As String = defaultSettingsRegPath & "\Default Advanced Settings"
        ' Each single-argument DeleteSubKey and DeleteSubKeyTree throws ArgumentException when the
        ' key is absent, so one missing key stops every delete after it. DeleteSubKey also throws
        ' InvalidOperationException on a key that has subkeys.
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default legend settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Legend Settings"
        ' DeleteSubKeyTree is used for the legend, reference task and reference milestone keys.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(settingsRegKeyPath)

        'Remove the default msp import settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default MSP Import Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default progress bar settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default ProgressBar Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default reference task defaults
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Ref Task Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(settingsRegKeyPath)

        'Remove the default reference milestone setting
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Reference Milestone Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(settingsRegKeyPath)

        'Remove the default status line settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default StatusLine Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default swimlane settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Swimlane Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default Task Settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Task Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

        'Remove the default timeline settings
        settingsRegKeyPath = defaultSettingsRegPath & "\Default Timeline Settings"
        My.Computer.Registry.CurrentUser.DeleteSubKey(settingsRegKeyPath)

    End Sub

    ''' <summary>
    ''' The folder must exist, or Directory.GetFiles throws DirectoryNotFoundException. It returns
    ''' the full path of every file, whatever its extension.
    ''' </summary>
    Public Shared Function GetSettingsTemplates() As String()

        Return Directory.GetFiles(Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates"))

    End Function

    ''' <summary>
    ''' Copies the chosen file into the templates folder, creating the folder if needed. Returns
    ''' True and the new path, or False and an empty string when no file was chosen.
    ''' </summary>
    Public Shared Function ImportSettingsTemplate() As Tuple(Of Boolean, String)

        Dim selectedFile As String = BrowseForJSONFile("Please browse for a settings template JSON file")

        If Not String.IsNullOrWhiteSpace(selectedFile) Then

            Dim selectedFileName As String = GetFileNameWithoutFilePath(selectedFile)

            Dim settingsTemplateDir As New DirectoryInfo(Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates"))

            If Not settingsTemplateDir.Exists Then
                settingsTemplateDir.Create()
            End If

            Dim newFile As String = Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates", selectedFileName)

            ' The overwrite flag replaces a same-named template without asking, unlike
            ' SerializeSettings.
            File.Copy(selectedFile, newFile, True)

            Return New Tuple(Of Boolean, String)(True, newFile)

        Else

            Return New Tuple(Of Boolean, String)(False, String.Empty)

        End If

    End Function

End Class
