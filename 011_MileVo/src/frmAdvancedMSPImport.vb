' A dialog that collects the options for importing schedule tasks into the active slide and passes
' them to an MSPImporter. On load it fills the combo boxes and copies saved defaults into the
' controls. It then runs the CheckedChanged handlers directly so that the enabled and visible
' states match the restored values. This order matters because those handlers read the control
' values that PopulateDefaultOptions has just set. On Import, InputIsOkay checks the combo boxes,
' and only if every check passes are the control values, a GanttFormatter and an
' AdvancedTaskOptions handed to the importer.
Imports CyraVik.WPF.Extended
Imports CyraVik.Common.Extensions
Imports CyraVik.Common.Forms
Imports CyraVik.Common.TextServices
Public Class frmAdvancedMSPImport

    Private Sub frmAdvancedImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'When the load event fires, the form will populate constituent controls
        'with options, and load the form with default settings

        'Populate the drop downs with appropriate options
        PopulateComboBoxes()

        'disable the override task types choices if none are available
        If cboOverridingTaskTypes.Items.Count = 0 Then
            ' The count is taken after PopulateComboBoxes has run, so an empty legend type list
            ' leaves the override option unusable; PopulateDefaultOptions later sets its text to
            ' an empty string in that case.
            chkOverrideTaskTypes.Enabled = False
        End If
        'Restore the dialog options to their original values
        PopulateDefaultOptions()

        'Have to call all the check-changed events to ensure proper behavior
        CallAllCheckChangedEvents()

        ' Called last, after PopulateDefaultOptions has already assigned CurrentColor on
        ' cpGanttLineColor.
        WPFHelper.LoadColorPicker(cpGanttLineColor)

    End Sub

    ''' <summary>
    ''' Each combo box gets its item list from ComboBoxPopulator. InputIsOkay later passes these
    ''' same combo boxes to InputValidation.ComboBoxInputIsValidOption, so their contents feed into
    ''' validation.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        'Call methods in the combobox populator to add options to comboboxes on the form.

        ComboBoxPopulator.PopulateMSPMatchingOptions(cboMatchField)
        ComboBoxPopulator.PopulateMSPTaskTypeFields(cboCodeField)
        ComboBoxPopulator.PopulateTaskLegendTypes(cboOverridingTaskTypes, False)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboTaskText)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboSummaryText)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboMilestoneText)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboGanttTextBoxText)
        ComboBoxPopulator.PopulateCBLineStyle(cboGanttLineStyle)

        ComboBoxPopulator.PopulateMSPPctCompleteOptions(cboPctCompleteField)
        ComboBoxPopulator.PopulateMSPStartFinishFields(cboRefTaskStartFinishFields)
        ComboBoxPopulator.PopulateMSPDateFields(cboOtherRefMSDateField)

        ComboBoxPopulator.PopulateTaskDateFields(cboTaskDateFields)
        ComboBoxPopulator.PopulateTaskDateFields(cboSummaryDateFields)
        ComboBoxPopulator.PopulateMilestoneDateFields(cboMilestoneDateField)

    End Sub
    Private Sub PopulateDefaultOptions()
        'Populates default options for the form.
        Dim dlgDefaults As MSPImportDefaultSettings = Globals.PresentationPro.Defaults.MSPImportDefaults


        ' Setting Text raises TextChanged, which runs cboTaskText_TextChanged. If the match field
        ' does not contain "unique id", that handler forces cboCodeField to "Auto". The handler
        ' runs again when the next line assigns cboCodeField, so the saved code field only
        ' survives when matching on a unique ID.
        cboMatchField.Text = dlgDefaults.FieldToMatchShapes
        cboCodeField.Text = dlgDefaults.FieldToCodeShapes
        chkImportAsMilestones.Checked = dlgDefaults.ImportAsMilestones
        cboMilestoneDate.Text = dlgDefaults.MilestoneDate

        chkAddLegends.Checked = dlgDefaults.AddLegends
        cboTaskText.Text = dlgDefaults.TaskDisplayText
        cboSummaryText.Text = dlgDefaults.SummaryDisplayText
        cboMilestoneText.Text = dlgDefaults.MilestoneDisplayText


        chkAddProgressBars.Checked = dlgDefaults.AddProgressBars
        cboPctCompleteField.Text = dlgDefaults.ProgressBarPctCompleteField
        chkAddBaselineRefTasks.Checked = dlgDefaults.AddBaselineRefTasks
        txtBaselineRefTaskText.Text = dlgDefaults.BaselineRefTaskText
        chkAddOtherRefTasks.Checked = dlgDefaults.AddOtherRefTasks
        ' The start and finish field names are joined with a slash, so Start1 and Finish1 become
        ' "Start1/Finish1". CreateAdditionalShapeOptions splits on the same slash to get the two
        ' names back.
        cboRefTaskStartFinishFields.Text = dlgDefaults.OtherRefTaskStartField + "/" + dlgDefaults.OtherRefTaskFinishField
        txtOtherRefTaskText.Text = dlgDefaults.OtherRefTaskText

        chkAddBaselineRefMSs.Checked = dlgDefaults.AddBaselineRefMSs
        txtBaselineRefMSText.Text = dlgDefaults.BaselineRefMSText
        chkAddDeadlineRefMSs.Checked = dlgDefaults.AddDeadlineRefMSs
        txtDeadlineRefMSText.Text = dlgDefaults.DeadlineRefMSText

        chkAddOtherRefMSs.Checked = dlgDefaults.AddOtherRefMilestones
        cboOtherRefMSDateField.Text = dlgDefaults.OtherRefMSDateField
        txtOtherRefMSText.Text = dlgDefaults.OtherRefMSText

        ' The Gantt text box choice always starts at "None" rather than a saved default.
        cboGanttTextBoxText.Text = "None"

        dlgDefaults = Nothing

        ' The override option always starts unchecked, and the first legend type is preselected so
        ' that turning the option on already shows a value.
        chkOverrideTaskTypes.Checked = False
        If cboOverridingTaskTypes.Items.Count > 0 Then
            cboOverridingTaskTypes.Text = cboOverridingTaskTypes.Items(0).ToString
        Else
            cboOverridingTaskTypes.Text = String.Empty
        End If


        ' These date field choices are fixed starting strings and are not taken from the saved
        ' import defaults.
        cboTaskDateFields.Text = "Start/Finish"
        cboSummaryDateFields.Text = "Start/Finish"
        cboMilestoneDateField.Text = "Finish"


        Dim ganttDefaults As TaskDefaultSettings = Globals.PresentationPro.Defaults.TaskDefaults

        ' Value takes a Decimal, hence the CDec conversions of the stored task defaults.
        numShapeHeight.Value = CDec(ganttDefaults.TaskHeight)
        numTopMargin.Value = CDec(ganttDefaults.TopMargin)
        If ganttDefaults.DisplayGantt Then
            radDisplayGantt.Checked = True
        Else
            radDisplayWaterfall.Checked = True
        End If
        cboGanttLineStyle.Text = ganttDefaults.GanttLineStyle
        numGanttLineWidth.Value = CDec(ganttDefaults.GanttLineWidth)
        ' The stored ARGB value is converted to the picker's colour type; btnImport_Click converts
        ' CurrentColor.RGB back with RGBtoARGB.
        cpGanttLineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(ganttDefaults.GanttLineColorARGB)
        ganttDefaults = Nothing

        'Global settings
        chkOneShape.Checked = False
        ' The page count, one-shape, slide target and auto-space settings are reset to fixed
        ' values on every load, whatever was chosen before.
        numPageCount.Value = 1
        radImportCurrentSlide.Checked = True
        chkAutoSpace.Checked = True
    End Sub

    ''' <summary>
    ''' Calls the handlers directly with e as Nothing, because assigning Checked a value it already
    ''' has raises no CheckedChanged. Without these calls, dependent controls would keep their
    ''' designer state. Most handlers read their controls by name; chkAutoSpace_CheckedChanged reads
    ''' sender, so that call must pass chkAutoSpace itself.
    ''' </summary>
    Private Sub CallAllCheckChangedEvents()

        ' Runs after the default values have gone through the TextChanged handler, so the
        ' cboCodeField.Enabled value set here is the one left in place when loading finishes.
        chkOverrideTaskTypes_CheckedChanged(chkOverrideTaskTypes, Nothing)
        chkOneShape_CheckedChanged(chkOneShape, Nothing)
        chkAutoSpace_CheckedChanged(chkAutoSpace, Nothing)
        radDisplayWaterfall_CheckedChanged(radDisplayWaterfall, Nothing)
        chkAddProgressBars_CheckedChanged(chkAddProgressBars, Nothing)
        chkAddRefTasks_CheckedChanged(chkAddOtherRefTasks, Nothing)
        chkAddOtherRefMSs_CheckedChanged(chkAddBaselineRefMSs, Nothing)
        chkImportAsMilestones_CheckedChanged(chkImportAsMilestones, Nothing)
        chkAddBaselineRefTasks_CheckedChanged(chkAddBaselineRefTasks, Nothing)
        chkAddBaselineRefMSs_CheckedChanged(chkAddBaselineRefMSs, Nothing)
        chkAddDeadlineRefMSs_CheckedChanged(chkAddDeadlineRefMSs, Nothing)

    End Sub

    ''' <summary>
    ''' The Import button is disabled and a wait cursor is shown while the import runs; both are
    ''' restored after either branch.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        'User clicks the import button.
        Dim refTaskDateFields As String()

        SetBusyStatus(True)

        Cursor.Current = Cursors.WaitCursor

        If InputIsOkay() = True Then
            'Start date/end date refers to the start and/or end date in the Other Reference Task dialog
            refTaskDateFields = Split(cboRefTaskStartFinishFields.Text, "/")

            ' Arguments are positional and must match the MSPImporter constructor order. The
            ' GanttFormatter gets half the top margin as its first argument, so a margin of 10
            ' gives 5. Only radImportNewSlide is passed, so a False value means the current slide.
            Dim importer As New MSPImporter(cboMatchField.Text, cboCodeField.Text,
                                                     chkOverrideTaskTypes.Checked, cboOverridingTaskTypes.Text,
                                                     chkAddLegends.Checked, chkImportAsMilestones.Checked, cboMilestoneDate.Text, chkAddCompleteLegends.Checked,
                                                     chkOneShape.Checked, CInt(numPageCount.Value),
                                                     radImportNewSlide.Checked, cboTaskDateFields.Text, cboSummaryDateFields.Text, cboMilestoneDateField.Text,
                                                     cboTaskText.Text, cboSummaryText.Text, cboMilestoneText.Text,
                                                     CDbl(numShapeHeight.Value), chkImportOnSamePlane.Checked, chkAutoSpace.Checked, CDbl(numTopMargin.Value),
                                                     radDisplayGantt.Checked,
                                                     New GanttFormatter(CDbl(numTopMargin.Value / 2), cboGanttLineStyle.Text, CDbl(numGanttLineWidth.Value),
                                                                        ColorUtilities.RGBtoARGB(cpGanttLineColor.CurrentColor.RGB), ""),
                                                     cboGanttTextBoxText.Text, CreateAdditionalShapeOptions())

            'For undo, we make a new undo entry.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            ' Imports into the active presentation at the active slide, right after a new undo
            ' entry has been started on PPTApp.
            importer.ImportSelectedMSPTasks(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())

        Else
            ' No import runs on this branch, and the form stays open so the user can correct the
            ' input and click again.
            MsgBox("Invalid input detected. Please correct input and try agian. Controls with invalid input will be highlighted red.",
                   MsgBoxStyle.Exclamation, "Presentation Professional")
        End If

        Cursor.Current = Cursors.Default


        SetBusyStatus(False)
    End Sub

    ''' <summary>
    ''' Builds the progress bar and reference task and milestone options. The start and finish
    ''' fields come from splitting the combo text on "/", so "Start1/Finish1" gives Start1 and
    ''' Finish1. The text and field values are read even when their checkboxes are off and their
    ''' controls are disabled; the Has flags record which options apply.
    ''' </summary>
    Private Function CreateAdditionalShapeOptions() As AdvancedTaskOptions
        Dim refTaskDateFields As String()
        'Start date/end date refers to the start and/or end date in the Other Reference Task dialog
        refTaskDateFields = Split(cboRefTaskStartFinishFields.Text, "/")

        ' refTaskDateFields(1) only exists if the text contains a "/". Anything after a second "/"
        ' is ignored.
        Dim options As New AdvancedTaskOptions With {.HasProgressBar = chkAddProgressBars.Checked,
                                                     .MSPPctCompleteField = cboPctCompleteField.Text,
                                                     .HasBaselineRefTask = chkAddBaselineRefTasks.Checked,
                                                     .BaselineRefTaskText = txtBaselineRefTaskText.Text,
                                                     .HasOtherRefTask = chkAddOtherRefTasks.Checked,
                                                     .OtherRefTaskText = txtOtherRefTaskText.Text,
                                                     .OtherRefTaskStartField = refTaskDateFields(0),
                                                     .OtherRefTaskFinishField = refTaskDateFields(1),
                                                     .HasBaselineRefMilestone = chkAddBaselineRefMSs.Checked,
                                                     .BaselineRefMSText = txtBaselineRefMSText.Text,
                                                     .HasDeadlineRefMilestone = chkAddDeadlineRefMSs.Checked,
                                                     .DeadlineRefMSText = txtDeadlineRefMSText.Text,
                                                     .HasOtherRefMilestone = chkAddOtherRefMSs.Checked,
                                                     .OtherRefMSText = txtOtherRefMSText.Text,
                                                     .OtherRefMSDateField = cboOtherRefMSDateField.Text}

        Return options
    End Function

    ''' <summary>
    ''' Every check runs instead of stopping at the first failure, so all invalid combo boxes are
    ''' evaluated in a single pass. Disabled combo boxes such as cboPctCompleteField are checked
    ''' too.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        'Validate the import inputs.
        'Initialize output to 'true'. If any test fails, output is set to false.

        Dim isOkay As Boolean = True

        If InputValidation.ComboBoxInputIsValidOption(cboMatchField, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboCodeField, True) = False Then isOkay = False

        If InputValidation.ComboBoxInputIsValidOption(cboTaskText, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboSummaryText, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboMilestoneText, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboGanttLineStyle, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboGanttTextBoxText, True) = False Then isOkay = False

        If InputValidation.ComboBoxInputIsValidOption(cboPctCompleteField, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboRefTaskStartFinishFields, True) = False Then isOkay = False
        If InputValidation.ComboBoxInputIsValidOption(cboOtherRefMSDateField, True) = False Then isOkay = False

        Return isOkay
    End Function

    Private Sub chkOneShape_CheckedChanged(sender As Object, e As EventArgs) Handles chkOneShape.CheckedChanged
        'If chkOneShape is checked, then disable the page counter and make a single-page deck,
        'If chkOneShape is unchecked, enable the page counter.
        If chkOneShape.Checked = True Then
            ' Forcing the value to 1 before disabling the counter means the importer always
            ' receives a page count of 1 while chkOneShape is on.
            numPageCount.Value = 1
            numPageCount.Enabled = False
        Else
            numPageCount.Enabled = True
        End If
    End Sub
    Private Sub chkAutoSpace_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoSpace.CheckedChanged
        ' Reads Checked from sender through late binding, so any caller must pass a CheckBox. Auto
        ' spacing only locks the margin field; its value is still passed to the importer and to
        ' the GanttFormatter.
        If (sender.Checked) Then
            numTopMargin.Enabled = False
        Else
            numTopMargin.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Importing on the same plane forces the waterfall display and locks both radio buttons. If
    ''' setting radDisplayWaterfall.Checked changes its value, its handler also disables the Gantt
    ''' line controls.
    ''' </summary>
    Private Sub chkImportOnSamePlane_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportOnSamePlane.CheckedChanged
        If (sender.Checked) Then
            radDisplayWaterfall.Checked = True
            radDisplayWaterfall.Enabled = False
            radDisplayGantt.Enabled = False
        Else
            radDisplayWaterfall.Enabled = True
            radDisplayGantt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The Gantt line style, width, text box and colour apply only to the Gantt display, so they
    ''' are locked while waterfall is selected. The colour picker is switched through IsEnabled
    ''' rather than Enabled.
    ''' </summary>
    Private Sub radDisplayWaterfall_CheckedChanged(sender As Object, e As EventArgs) Handles radDisplayWaterfall.CheckedChanged

        If (radDisplayWaterfall.Checked) Then
            cboGanttLineStyle.Enabled = False
            numGanttLineWidth.Enabled = False
            cboGanttTextBoxText.Enabled = False
            cpGanttLineColor.IsEnabled = False
        Else
            cboGanttLineStyle.Enabled = True
            numGanttLineWidth.Enabled = True
            cboGanttTextBoxText.Enabled = True
            cpGanttLineColor.IsEnabled = True
        End If

    End Sub

    Private Sub chkAddProgressBars_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddProgressBars.CheckedChanged
        If chkAddProgressBars.Checked Then
            cboPctCompleteField.Enabled = True
        Else
            cboPctCompleteField.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Although named for reference tasks in general, it handles only chkAddOtherRefTasks; the
    ''' baseline text box has its own handler below.
    ''' </summary>
    Private Sub chkAddRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOtherRefTasks.CheckedChanged
        If chkAddOtherRefTasks.Checked Then
            cboRefTaskStartFinishFields.Enabled = True
            txtOtherRefTaskText.Enabled = True
        Else
            cboRefTaskStartFinishFields.Enabled = False
            txtOtherRefTaskText.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Affects only the other reference milestone controls; the baseline and deadline milestone
    ''' text boxes have separate handlers.
    ''' </summary>
    Private Sub chkAddOtherRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOtherRefMSs.CheckedChanged
        If chkAddOtherRefMSs.Checked Then
            cboOtherRefMSDateField.Enabled = True
            txtOtherRefMSText.Enabled = True
        Else
            cboOtherRefMSDateField.Enabled = False
            txtOtherRefMSText.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' One handler serves nine combo boxes. It first validates the combo box that changed, then
    ''' re-applies the match-field rule whichever of them raised the event. The match test ignores
    ''' case, so "Unique ID" and "Task Unique ID" both qualify.
    ''' </summary>
    Private Sub cboTaskText_TextChanged(sender As Object, e As EventArgs) Handles cboTaskText.TextChanged, cboRefTaskStartFinishFields.TextChanged, cboSummaryText.TextChanged, cboMilestoneText.TextChanged, cboMatchField.TextChanged, cboGanttLineStyle.TextChanged, cboCodeField.TextChanged, cboGanttTextBoxText.TextChanged, cboPctCompleteField.TextChanged
        InputValidation.CheckComboBoxIsValidOption(CType(sender, ComboBox), True)

        'If matching field is 'Unique ID' enable the code field. Else, set code field to auto and disable it
        If cboMatchField.Text.ToLower.Contains("unique id") = True Then
            cboCodeField.Enabled = True
            chkAddCompleteLegends.Enabled = True
        Else
            ' When the code field's text was something else, this assignment raises this handler
            ' again for cboCodeField; the second run sets the same "Auto" again and so causes no
            ' further event.
            cboCodeField.Text = "Auto"
            cboCodeField.Enabled = False
            ' Unchecking before disabling ensures the importer never receives True for complete
            ' legends unless the match field is a unique ID.
            chkAddCompleteLegends.Checked = False
            chkAddCompleteLegends.Enabled = False
        End If
    End Sub

    Private Sub btnExamples_Click(sender As Object, e As EventArgs) Handles btnExamples.Click
        'Creates the show examples form.
        Dim dlg As New frmDisplayExamples
        dlg.ShowCenteredIn(Me, True)
        ' Dispose runs after ShowCenteredIn returns, so a new examples form is created for each
        ' click.
        dlg.Dispose()
    End Sub


    Private Sub chkAddBaselineRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddBaselineRefTasks.CheckedChanged
        If chkAddBaselineRefTasks.Checked Then
            txtBaselineRefTaskText.Enabled = True
        Else
            txtBaselineRefTaskText.Enabled = False
        End If
    End Sub

    Private Sub chkAddBaselineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddBaselineRefMSs.CheckedChanged
        If chkAddBaselineRefMSs.Checked Then
            txtBaselineRefMSText.Enabled = True
        Else
            txtBaselineRefMSText.Enabled = False
        End If
    End Sub

    Private Sub chkAddDeadlineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddDeadlineRefMSs.CheckedChanged
        If chkAddDeadlineRefMSs.Checked Then
            txtDeadlineRefMSText.Enabled = True
        Else
            txtDeadlineRefMSText.Enabled = False
        End If
    End Sub

    Private Sub chkImportAsMilestones_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAsMilestones.CheckedChanged
        'Displays the milestone dialog if import milestones is checked
        If chkImportAsMilestones.Checked Then
            ' Unlike the other dependent controls, the milestone date controls are hidden rather
            ' than disabled, yet cboMilestoneDate.Text is still passed to the importer when
            ' hidden.
            lblMilestoneDate.Visible = True
            cboMilestoneDate.Visible = True
        Else
            lblMilestoneDate.Visible = False
            cboMilestoneDate.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Only the Import button reflects the busy state; the other controls stay usable while an
    ''' import runs.
    ''' </summary>
    Private Sub SetBusyStatus(IsBusy As Boolean)
        'Sets the busy status
        If IsBusy = True Then
            btnImport.Enabled = False
        Else
            btnImport.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The code field and the overriding task types are switched in opposite ways, so only one is
    ''' enabled at a time. Because the TextChanged handler also sets cboCodeField.Enabled, whichever
    ''' handler ran last decides the code field's state.
    ''' </summary>
    Private Sub chkOverrideTaskTypes_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverrideTaskTypes.CheckedChanged
        'enables/disables task type override controls as appropriate
        If chkOverrideTaskTypes.Checked Then
            cboCodeField.Enabled = False
            cboOverridingTaskTypes.Enabled = True
        Else
            cboCodeField.Enabled = True
            cboOverridingTaskTypes.Enabled = False
        End If
    End Sub

End Class
