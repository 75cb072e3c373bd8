''' <summary>
''' A dialog that gathers optional extras for a task or milestone shape (a progress bar, a reference
''' task bar and a reference milestone) and packs them into _advancedOps for the caller to read once
''' the form closes. On load it fills the combo boxes, turns off the progress bar tab for
''' milestones, and allows automatic percent complete only when the active slide yields a status
''' line shape. The checkbox handlers switch whole groups of controls on or off so that the inputs
''' follow the checked options. OK validates first, then builds the options object and sets
''' DialogResult to OK. FormClosing rebuilds the object on every close, so TaskType must be set
''' before the form is shown.
''' </summary>
Public Class frmAdvancedTaskOptions
    ''' <summary>
    ''' Replaced by a new instance each time CreateLocalAdvOpsObject runs, so callers should read it
    ''' only after the dialog has closed.
    ''' </summary>
    Public _advancedOps As AdvancedTaskOptions
    ''' <summary>
    ''' Compared case-insensitively with "milestone" in Load, so it must not be Nothing by then.
    ''' </summary>
    Public TaskType As String
    Private _progBar As ProgressBar
    Private _referenceTask As Task

#Region "OK button and validation"

    ''' <summary>
    ''' On failed validation the form stays open with its inputs untouched, and the message box
    ''' explains why.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If (InputIsOkay()) Then
            CreateLocalAdvOpsObject()

            ' close form with DialogResult.OK
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Every check runs even after one fails, so each combo box is validated each time.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim isValid As Boolean = True

        'Gather all comboboxes
        If ((InputValidation.ComboBoxInputIsValidOption(cboProgressBarPosition, True) = False)) Then
            isValid = False
        End If
        If (InputValidation.ComboBoxInputIsValidOption(cboPctCompleteTextAlignment, True) = False) Then
            isValid = False
        End If
        If (InputValidation.ComboBoxInputIsValidOption(cboRefTaskShapeStyle, True) = False) Then
            isValid = False
        End If
        If (InputValidation.ComboBoxInputIsValidOption(cboRefTaskTextAlignment, True) = False) Then
            isValid = False
        End If
        If (InputValidation.ComboBoxInputIsValidOption(cboRefMSShapeStyle, True) = False) Then
            isValid = False
        End If
        If (InputValidation.ComboBoxInputIsValidOption(cboRefMSTextAlignment, True) = False) Then
            isValid = False
        End If

        Dim refTaskDateIsInvalid = False
        ' Only checked when the reference task is enabled; equal start and finish pass, while a
        ' finish one day before the start fails.
        If (chkAddRefTask.Checked AndAlso dtRefTaskFinish.Value < dtRefTaskStart.Value) Then
            refTaskDateIsInvalid = True
            isValid = False
        End If

        ' The date message takes precedence even when combo boxes are also invalid, so the user
        ' sees only one reason at a time.
        If isValid = False Then
            If refTaskDateIsInvalid = True Then
                MsgBox("You have invalid inputs. The start date of the reference task cannot be greater than it's finish date.", vbCritical, "Presentation Professional")
            Else
                MsgBox("You have invalid inputs. Please correct input before proceeding.", vbCritical, "Presentation Professional")
            End If
        End If

        Return isValid
    End Function

#End Region

#Region "Progress Bar Options and Validation"

    ''' <summary>
    ''' Starts from a fresh object each time, so options left unchecked keep the new object's
    ''' defaults rather than earlier values.
    ''' </summary>
    Private Sub CreateLocalAdvOpsObject()
        _advancedOps = New AdvancedTaskOptions()
        'Populate local advanced ops object
        'Progress bar
        If (chkAddProgressBar.Checked = True) Then
            If (chkAutoCalcPctComplete.Checked = True) Then
                ' The auto-calc branch uses the constructor without a percentage, while the manual
                ' branch passes the spinner value. Both convert the picked colour with RGBtoARGB,
                ' whereas the reference shapes below store raw RGB.
                _advancedOps.AddProgressBar(New ProgressBar(ColorUtilities.RGBtoARGB(cpProgressBarColor.CurrentColor.RGB), cboProgressBarPosition.Text, cboPctCompleteTextAlignment.Text))
            Else
                _advancedOps.AddProgressBar(New ProgressBar(ColorUtilities.RGBtoARGB(cpProgressBarColor.CurrentColor.RGB), numUpDownPctComplete.Value, cboProgressBarPosition.Text, cboPctCompleteTextAlignment.Text))
            End If
            ' Only set when the box is checked; otherwise it keeps whatever the new object starts
            ' with.
            _advancedOps.HasProgressBar = True
        End If

        'Reference Task
        With _advancedOps
            If (chkAddRefTask.Checked = True) Then
                .HasOtherRefTask = True
                .OtherRefTaskStart = dtRefTaskStart.Value
                .OtherRefTaskFinish = dtRefTaskFinish.Value
                .OtherRefTaskShapeStyle = cboRefTaskShapeStyle.Text
                .OtherRefTaskRelativeSizePercentage = numUpDownRefTaskRelSize.Value
                .OtherRefTaskShapeColorRGB = cpRefTaskColor.CurrentColor.RGB
                .OtherRefTaskText = txtRefTaskText.Text
                .OtherRefTaskTextAlignment = cboRefTaskTextAlignment.Text
            Else
                .HasOtherRefTask = False
            End If

            'Reference Milestone
            If (chkAddRefMilestone.Checked = True) Then
                .HasOtherRefMilestone = True
                .OtherRefMSDate = dtRefMSDate.Value
                .OtherRefMSShapeStyle = cboRefMSShapeStyle.Text
                .OtherRefMSRelativeSizePercentage = numUpDownRefMSRelSize.Value
                .OtherRefMSShapeColorRGB = cpRefMSColor.CurrentColor.RGB
                .OtherRefMSText = txtRefMSText.Text
                .OtherRefMSTextAlignment = cboRefMSTextAlignment.Text
                ' The connector flag is recorded only when the reference milestone is enabled.
                .HasOtherRefMSConnector = chkAddRefMSConnectingLine.Checked
            Else
                .HasOtherRefMilestone = False
            End If
        End With
    End Sub

    Private Sub chkAddProgressBar_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddProgressBar.CheckedChanged
        If (chkAddProgressBar.Checked = True) Then
            EnableOrDisableProgressBarControls(True)
        Else 'checkbox unchecked so disable the progress bar controls
            EnableOrDisableProgressBarControls(False)
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables every progress bar input together, but auto-calc stays off whenever no
    ''' status line shape can be found, even when enableControls is True.
    ''' </summary>
    Private Sub EnableOrDisableProgressBarControls(enableControls As Boolean)
        ElementHost1.Enabled = enableControls

        'Auto-calc checkbox is disabled if the active slide doesn't have a "Tracking" shape on it
        Try
            If (StatusLine.GetStatusLineShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Is Nothing) Then
                chkAutoCalcPctComplete.Enabled = False
            Else
                chkAutoCalcPctComplete.Enabled = enableControls
            End If
        Catch ex As Exception
            chkAutoCalcPctComplete.Enabled = False 'Couldn't get the shape for some reason
        End Try

        ' A checked auto-calc box always keeps the manual percentage disabled, whatever
        ' enableControls is.
        If (chkAutoCalcPctComplete.Checked = True) Then
            numUpDownPctComplete.Enabled = False
        Else
            numUpDownPctComplete.Enabled = enableControls
        End If

        cboProgressBarPosition.Enabled = enableControls
        cboPctCompleteTextAlignment.Enabled = enableControls
    End Sub

    ''' <summary>
    ''' Unchecking auto-calc re-enables the manual percentage only while a progress bar is
    ''' requested; otherwise its current state is left as it is.
    ''' </summary>
    Private Sub chkAutoCalcPctComplete_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoCalcPctComplete.CheckedChanged
        If (chkAutoCalcPctComplete.Checked = True) Then
            numUpDownPctComplete.Enabled = False
        Else
            If (chkAddProgressBar.Checked = True) Then
                numUpDownPctComplete.Enabled = True
            End If
        End If
    End Sub
#End Region

    Private Sub frmAdvancedTaskOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        ComboBoxPopulator.PopulateCBProgressBarPosition(cboProgressBarPosition)
        ' Runs the validation handler once so the combo box's initial text gets the same check as
        ' a user edit.
        cbos_TextChanged(cboProgressBarPosition, Nothing)
        ComboBoxPopulator.PopulateCBTextAlignment(cboRefTaskTextAlignment)
        ComboBoxPopulator.PopulateCBTextAlignment(cboRefMSTextAlignment)

        'Progress Bar options go to tasks, milestones are not affected
        If (TaskType.ToLower = "milestone") Then
            tabProgressBar.Enabled = False 'disable the "progress bar" tab for milestones
        Else
            tabProgressBar.Enabled = True
        End If

        'Auto-calc checkbox is disabled if the active slide doesn't have a "Tracking" shape on it
        Try
            If (StatusLine.GetStatusLineShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Is Nothing) Then
                chkAutoCalcPctComplete.Enabled = False
            Else
                ' When a status line shape exists, auto-calc is checked by default, but it becomes
                ' usable only if the progress bar box is already checked.
                chkAutoCalcPctComplete.Checked = True
                If (chkAddProgressBar.Checked = True) Then
                    chkAutoCalcPctComplete.Enabled = True
                End If
            End If
        Catch ex As Exception
            chkAutoCalcPctComplete.Enabled = False 'Couldn't get the shape for some reason
        End Try

        ' Brings both reference groups into line with their checkboxes' initial state, since
        ' CheckedChanged does not fire for the starting value.
        chkAddRefShape_CheckedChanged(chkAddRefTask, Nothing)
        chkAddRefShape_CheckedChanged(chkAddRefMilestone, Nothing)
    End Sub

    Private Sub frmAdvancedTaskOptions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including cancel and the window's close button, and also after OK,
        ' where the object has just been built. The caller therefore always receives a freshly
        ' built object that reflects the current controls.
        CreateLocalAdvOpsObject()
    End Sub

    ''' <summary>
    ''' Assumes each reference checkbox shares a container with exactly the controls it governs;
    ''' every sibling in that container is toggled.
    ''' </summary>
    Private Sub chkAddRefShape_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddRefTask.CheckedChanged, chkAddRefMilestone.CheckedChanged
        'enables/disables all the controls in the enclosing parent that the sender checkbox belongs to
        Dim thisCheckBox As CheckBox = CType(sender, CheckBox)
        For Each ctrl As Control In thisCheckBox.Parent.Controls
            If (Not ctrl Is thisCheckBox) Then
                If (thisCheckBox.Checked = True) Then
                    ctrl.Enabled = True
                Else
                    ctrl.Enabled = False
                End If

            End If
        Next
    End Sub

    'Validates input on drop-down combo boxes
    Private Sub cbos_TextChanged(sender As Object, e As EventArgs) Handles cboProgressBarPosition.TextChanged, 
                                                                            cboPctCompleteTextAlignment.TextChanged, cboRefTaskShapeStyle.TextChanged,
                                                                            cboRefTaskTextAlignment.TextChanged, cboRefMSShapeStyle.TextChanged, cboRefMSTextAlignment.TextChanged
        ' Gives immediate feedback while typing; InputIsOkay repeats the check when OK is clicked.
        InputValidation.CheckComboBoxIsValidOption(sender, True)
    End Sub
End Class
