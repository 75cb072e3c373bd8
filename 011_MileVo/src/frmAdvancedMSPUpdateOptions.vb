''' <summary>
''' Edits an MSPUpdateAdvancedOptions object held in the public advOps field, which the caller must
''' set before the form loads because Load reads it straight away. On Load the combo boxes are
''' filled with their choices and then set to the stored values. Each check box's CheckedChanged
''' handler enables or disables the controls that depend on it. On Accept, ten combo boxes are
''' validated, and only if all pass are the controls copied back into advOps and the dialog result
''' set to OK. A shared TextChanged handler re-validates seven of those combo boxes as the user
''' edits them.
''' </summary>
Public Class frmAdvancedMSPUpdateOptions

    Public advOps As MSPUpdateAdvancedOptions

    Private Sub frmAdvancedMSPUpdateOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        PopulateMSProjectControls()
    End Sub

    ''' <summary>
    ''' Fills the lists first so the stored values assigned to each combo's Text afterwards have
    ''' items to match. Assigning Checked and Text here also fires the CheckedChanged and
    ''' TextChanged handlers below. CheckedChanged only fires when the value differs from the check
    ''' box's initial state, so otherwise the dependent controls keep their designer enabled state.
    ''' </summary>
    Private Sub PopulateMSProjectControls()
        'Basic Options
        ComboBoxPopulator.PopulateMSPTaskTypeFields(cboTaskTypeCodeField)
        'Update Text Options
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboTaskTextField)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboSummaryTextField)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboMilestoneTextField)
        ComboBoxPopulator.PopulateMSPPctCompleteOptions(cboPctCompleteField)
        ComboBoxPopulator.PopulateMSPStartFinishFields(cboRefTaskStartFinishFields)
        ComboBoxPopulator.PopulateMSPDateFields(cboOtherRefMSDateField)
        'Update Date Fields
        ComboBoxPopulator.PopulateTaskDateFields(cboTaskDateFields)
        ComboBoxPopulator.PopulateTaskDateFields(cboSummaryDateFields)
        ComboBoxPopulator.PopulateMilestoneDateFields(cboMilestoneDateField)

        'Update Date field options
        chkUpdateDateFields.Checked = advOps.UpdateShapeDateFields
        cboTaskDateFields.Text = advOps.TaskDateFields
        cboSummaryDateFields.Text = advOps.SummaryDateFields
        cboMilestoneDateField.Text = advOps.MilestoneDateField

        'Update Legend Stype
        chkUpdateTaskType.Checked = advOps.UpdateTaskTypes
        cboTaskTypeCodeField.Text = advOps.TaskTypeCodeField
        chkAddLegends.Checked = advOps.AddLegends
        chkMatchLegendStyles.Checked = advOps.MatchLegends
        chkUpdateText.Checked = advOps.UpdateShapeText

        'Update Text Options
        cboTaskTextField.Text = advOps.TaskTextField
        cboSummaryTextField.Text = advOps.SummaryTextField
        cboMilestoneTextField.Text = advOps.MilestoneTextField
        '
        'Shape Options
        '
        Dim myShapeOps As AdvancedTaskOptions
        myShapeOps = advOps.AdditionalShapeOptions
        chkAddProgressBars.Checked = myShapeOps.HasProgressBar
        cboPctCompleteField.Text = myShapeOps.MSPPctCompleteField

        chkAddBaselineRefTasks.Checked = myShapeOps.HasBaselineRefTask
        txtBaselineRefTaskText.Text = myShapeOps.BaselineRefTaskText
        chkAddOtherRefTasks.Checked = myShapeOps.HasOtherRefTask
        ' The start and finish field names are shown as one combined choice joined by a slash; a
        ' start of A and a finish of B display as "A/B". SetLocalAdvOps splits the text back on
        ' the same character.
        cboRefTaskStartFinishFields.Text = myShapeOps.OtherRefTaskStartField & "/" & myShapeOps.OtherRefTaskFinishField
        txtOtherRefTaskText.Text = myShapeOps.OtherRefTaskText

        chkAddBaselineRefMSs.Checked = myShapeOps.HasBaselineRefMilestone
        txtBaselineRefMSText.Text = myShapeOps.BaselineRefMSText
        chkAddDeadlineRefMSs.Checked = myShapeOps.HasDeadlineRefMilestone
        txtDeadlineRefMSText.Text = myShapeOps.DeadlineRefMSText
        chkAddOtherRefMSs.Checked = myShapeOps.HasOtherRefMilestone
        cboOtherRefMSDateField.Text = CStr(myShapeOps.OtherRefMSDateField)
        txtOtherRefMSText.Text = myShapeOps.OtherRefMSText
        myShapeOps = Nothing
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a form shown as a modal dialog. If any check fails the form
    ''' stays open and advOps is left unchanged, because nothing is written back unless every check
    ''' in InputIsOkay passes.
    ''' </summary>
    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        If InputIsOkay() = True Then
            SetLocalAdvOps()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Copies each control's current value into advOps, including controls that their check box has
    ''' disabled. The text of a disabled option is therefore kept as shown rather than cleared.
    ''' </summary>
    Private Sub SetLocalAdvOps()
        'get the start finish fields for use later on.
        Dim refTaskDateFields() As String
        ' Split on "/" turns "A/B" into ("A", "B"), and indexes 0 and 1 are read below. This
        ' relies on the combo text containing a slash, which InputIsOkay tests with
        ' ComboBoxInputIsValidOption before this method is reached.
        refTaskDateFields = Split(cboRefTaskStartFinishFields.Text, "/")
        '
        advOps.UpdateTaskTypes = chkUpdateTaskType.Checked
        advOps.TaskTypeCodeField = cboTaskTypeCodeField.Text
        advOps.AddLegends = chkAddLegends.Checked
        advOps.MatchLegends = chkMatchLegendStyles.Checked
        advOps.UpdateShapeText = chkUpdateText.Checked
        'Get Text Options
        advOps.TaskTextField = cboTaskTextField.Text
        advOps.SummaryTextField = cboSummaryTextField.Text
        advOps.MilestoneTextField = cboMilestoneTextField.Text

        advOps.UpdateShapeDateFields = chkUpdateDateFields.Checked

        'Get date field options
        advOps.TaskDateFields = cboTaskDateFields.Text
        advOps.SummaryDateFields = cboSummaryDateFields.Text
        advOps.MilestoneDateField = cboMilestoneDateField.Text

        '
        'additional shape ops
        Dim myShapeOps As AdvancedTaskOptions
        myShapeOps = advOps.AdditionalShapeOptions
        'Add Progress Bars
        advOps.AdditionalShapeOptions.HasProgressBar = chkAddProgressBars.Checked
        advOps.AdditionalShapeOptions.MSPPctCompleteField = cboPctCompleteField.Text

        'Baseline Reference tasks
        advOps.AdditionalShapeOptions.HasBaselineRefTask = chkAddBaselineRefTasks.Checked
        advOps.AdditionalShapeOptions.BaselineRefTaskText = txtBaselineRefTaskText.Text

        'Other Reference Tasks
        advOps.AdditionalShapeOptions.HasOtherRefTask = chkAddOtherRefTasks.Checked
        advOps.AdditionalShapeOptions.OtherRefTaskStartField = refTaskDateFields(0)
        advOps.AdditionalShapeOptions.OtherRefTaskFinishField = refTaskDateFields(1)
        advOps.AdditionalShapeOptions.OtherRefTaskText = txtOtherRefTaskText.Text

        'Baseline milestones
        advOps.AdditionalShapeOptions.HasBaselineRefMilestone = chkAddBaselineRefMSs.Checked
        advOps.AdditionalShapeOptions.BaselineRefMSText = txtBaselineRefMSText.Text

        'Deadline Milestones
        advOps.AdditionalShapeOptions.HasDeadlineRefMilestone = chkAddDeadlineRefMSs.Checked
        advOps.AdditionalShapeOptions.DeadlineRefMSText = txtDeadlineRefMSText.Text

        'Other Reference milestones
        advOps.AdditionalShapeOptions.HasOtherRefMilestone = chkAddOtherRefMSs.Checked
        ' The combo text is stored as it stands, while Load passes the stored value through CStr
        ' when showing it.
        advOps.AdditionalShapeOptions.OtherRefMSDateField = cboOtherRefMSDateField.Text
        advOps.AdditionalShapeOptions.OtherRefMSText = txtOtherRefMSText.Text
    End Sub

    ''' <summary>
    ''' Runs all ten combo-box checks without stopping at the first failure, so each one is
    ''' evaluated on every Accept, and returns False if any one fails. Combo boxes disabled by their
    ''' check box are checked too, so a disabled option still needs a valid value before Accept
    ''' succeeds.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim isOK As Boolean = True
        If InputValidation.ComboBoxInputIsValidOption(cboTaskTextField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboTaskTypeCodeField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboSummaryTextField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboMilestoneTextField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboTaskDateFields, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboSummaryDateFields, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboMilestoneDateField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboPctCompleteField, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboRefTaskStartFinishFields, True) = False Then
            isOK = False
        End If
        If InputValidation.ComboBoxInputIsValidOption(cboOtherRefMSDateField, True) = False Then
            isOK = False
        End If
        Return isOK
    End Function

    ''' <summary>
    ''' The three text-field combos follow the text-update check box as a group, matching the three
    ''' text fields saved when UpdateShapeText is set.
    ''' </summary>
    Private Sub chkUpdateText_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateText.CheckedChanged
        If chkUpdateText.Checked = True Then
            cboTaskTextField.Enabled = True
            cboSummaryTextField.Enabled = True
            cboMilestoneTextField.Enabled = True
        Else
            cboTaskTextField.Enabled = False
            cboSummaryTextField.Enabled = False
            cboMilestoneTextField.Enabled = False
        End If
    End Sub

    Private Sub chkUpdateTaskType_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateTaskType.CheckedChanged
        If chkUpdateTaskType.Checked = True Then
            cboTaskTypeCodeField.Enabled = True
        Else
            cboTaskTypeCodeField.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The percent-complete field is only relevant while progress bars are being added.
    ''' </summary>
    Private Sub chkAddProgressBars_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddProgressBars.CheckedChanged
        If chkAddProgressBars.Checked = True Then
            cboPctCompleteField.Enabled = True
        Else
            cboPctCompleteField.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The combined start/finish combo and the reference task text box are enabled and disabled
    ''' together.
    ''' </summary>
    Private Sub chkAddOtherRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOtherRefTasks.CheckedChanged
        If chkAddOtherRefTasks.Checked = True Then
            cboRefTaskStartFinishFields.Enabled = True
            txtOtherRefTaskText.Enabled = True
        Else
            cboRefTaskStartFinishFields.Enabled = False
            txtOtherRefTaskText.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The milestone date combo and its text box are switched together, as they describe the same
    ''' other-reference milestone.
    ''' </summary>
    Private Sub chkAddOtherRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOtherRefMSs.CheckedChanged
        If chkAddOtherRefMSs.Checked = True Then
            cboOtherRefMSDateField.Enabled = True
            txtOtherRefMSText.Enabled = True
        Else
            cboOtherRefMSDateField.Enabled = False
            txtOtherRefMSText.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by seven combo boxes; sender identifies which one changed, and the CType cast works
    ''' because only ComboBox TextChanged events are wired here. The percent-complete, reference
    ''' start/finish and other milestone date combos are not listed, so they are only checked when
    ''' Accept runs InputIsOkay.
    ''' </summary>
    Private Sub cboTaskTypeCodeField_TextChanged(sender As Object, e As EventArgs) Handles cboTaskTypeCodeField.TextChanged, cboTaskTextField.TextChanged, cboSummaryTextField.TextChanged, cboMilestoneTextField.TextChanged, cboTaskDateFields.TextChanged, cboSummaryDateFields.TextChanged, cboMilestoneDateField.TextChanged
        InputValidation.CheckComboBoxIsValidOption(CType(sender, ComboBox), True)

    End Sub

    ''' <summary>
    ''' Only the label text box depends on this check box, since baseline milestones need no field
    ''' choice on this form.
    ''' </summary>
    Private Sub chkAddBaselineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddBaselineRefMSs.CheckedChanged
        If chkAddBaselineRefMSs.Checked = True Then
            txtBaselineRefMSText.Enabled = True
        Else
            txtBaselineRefMSText.Enabled = False
        End If
    End Sub

    Private Sub chkAddDeadlineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddDeadlineRefMSs.CheckedChanged
        If chkAddDeadlineRefMSs.Checked = True Then
            txtDeadlineRefMSText.Enabled = True
        Else
            txtDeadlineRefMSText.Enabled = False
        End If
    End Sub

    Private Sub chkAddBaselineRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddBaselineRefTasks.CheckedChanged
        If chkAddBaselineRefTasks.Checked = True Then
            txtBaselineRefTaskText.Enabled = True
        Else
            txtBaselineRefTaskText.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enables the three date-field combos together, matching how they are saved as a group
    ''' alongside UpdateShapeDateFields.
    ''' </summary>
    Private Sub chkUpdateDateFields_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateDateFields.CheckedChanged
        If Me.chkUpdateDateFields.Checked = True Then
            cboTaskDateFields.Enabled = True
            cboSummaryDateFields.Enabled = True
            cboMilestoneDateField.Enabled = True
        Else
            cboTaskDateFields.Enabled = False
            cboSummaryDateFields.Enabled = False
            cboMilestoneDateField.Enabled = False
        End If
    End Sub
End Class
