''' <summary>
''' A dialog that edits an AdvancedTaskOptions object covering a progress bar, baseline and other
''' reference tasks, and baseline, deadline and other reference milestones. On load it fills the
''' combo boxes, copies the object passed in through AdvancedOps into the controls, and enables each
''' group according to its checkbox. On OK (once every listed combo validates) and again on any
''' close, it discards that object and builds a new one from the current control state, which
''' callers then read back through AdvancedOps. AdvancedOps must be set before the form loads,
''' because the load handler reads every member of it directly.
''' </summary>
Public Class frmAdvancedTaskOptionsMSPLink

#Region "Variables"
    ''' <summary>
    ''' Holds the caller's options while the form loads, then is replaced by a fresh instance each
    ''' time CreateLocalAdvOpsObject runs.
    ''' </summary>
    Private _advancedOps As AdvancedTaskOptions
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting this after the form has loaded does not refresh the controls; reading it after close
    ''' returns the rebuilt object whatever the DialogResult was, so callers should check the result
    ''' before using it.
    ''' </summary>
    Public Property AdvancedOps() As AdvancedTaskOptions
        Get
            Return _advancedOps
        End Get
        Set(ByVal value As AdvancedTaskOptions)
            _advancedOps = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The form stays open when validation fails, so the user can correct the highlighted input
    ''' without losing their entries.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If InputIsOkay() Then
            CreateLocalAdvOpsObject()
            ' Assigning DialogResult closes a modally shown form, which raises FormClosing and
            ' rebuilds the options a second time from the same unchanged controls.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Every combo is checked, rather than returning at the first failure, so all of them are
    ''' evaluated before the single message box is shown.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim inputOK As Boolean = True

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboProgressBarPosition, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboPctCompleteTextAlignment, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboProjectPctCompleteField, True) Then inputOK = False

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboBaselineRefTaskTextAlignment, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboBaselineRefTaskShapeStyle, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefTaskShapeStyle, True) Then inputOK = False

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefTaskTextAlignment, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefTaskDateFields, True) Then inputOK = False

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboBaselineRefMSShapeStyle, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboBaselineRefMSTextAlignment, True) Then inputOK = False

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboDeadlineRefMSShapeStyle, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboDeadlineRefMSTextAlignment, True) Then inputOK = False

        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefMSDateField, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefMSShapeStyle, True) Then inputOK = False
        If Not InputValidation.ComboBoxInputIsValidOption(Me.cboOtherRefMSTextAlignment, True) Then inputOK = False

        If Not inputOK Then
            MsgBox("You have invalid inputs. Please correct input before proceeding.", MsgBoxStyle.Critical, "Presentation Professional")
        End If

        Return inputOK
    End Function
    ''' <summary>
    ''' Only groups whose checkbox is ticked copy their detail settings; an unticked group gets just
    ''' its Has flag set False and keeps the new instance's defaults for everything else.
    ''' </summary>
    Private Sub CreateLocalAdvOpsObject()

        ' A new instance is created, so detail values loaded for a group that is now unticked are
        ' dropped instead of carried back to the caller.
        _advancedOps = New AdvancedTaskOptions

        'set options so they can be applied to task or milestones being created.

        If chkAddProgressBar.Checked Then
            _advancedOps.HasProgressBar = True
            _advancedOps.AddProgressBar(New ProgressBar(ColorUtilities.RGBtoARGB(Me.cpProgressBarColor.CurrentColor.RGB), 1, Me.cboProgressBarPosition.Text, Me.cboPctCompleteTextAlignment.Text))
            _advancedOps.MSPPctCompleteField = Me.cboProjectPctCompleteField.Text
        End If

        With _advancedOps
            If Me.chkAddBaselineRefTask.Checked Then
                .HasBaselineRefTask = True
                .BaselineRefTaskShapeStyle = Me.cboBaselineRefTaskShapeStyle.Text
                ' CInt rounds the NumericUpDown's Decimal value to the nearest integer, with
                ' halves going to the even number, so 12.5 becomes 12 and 13.5 becomes 14.
                .BaselineRefTaskRelativeSizePercentage = CInt(Me.numBaselineRefTaskRelSize.Value)
                .BaselineRefTaskShapeColorRGB = Me.cpBLRefTaskColor.CurrentColor.RGB
                .BaselineRefTaskText = Me.txtBaselineRefTaskText.Text
                .BaselineRefTaskTextAlignment = Me.cboBaselineRefTaskTextAlignment.Text
            Else
                .HasBaselineRefTask = False
            End If

            If Me.chkAddOtherRefTask.Checked Then
                ' The combo holds a start and finish field joined by "/", the same format
                ' PopulateOptions writes; "Start1/Finish1" splits into two parts, while text with
                ' no slash yields one element, so only the start field is set and the finish field
                ' keeps its default.
                Dim startFinishFields() As String = Split(Me.cboOtherRefTaskDateFields.Text, "/")
                .HasOtherRefTask = True
                .OtherRefTaskStartField = startFinishFields(0)
                If startFinishFields.Length > 1 Then .OtherRefTaskFinishField = startFinishFields(1)
                .OtherRefTaskShapeStyle = Me.cboOtherRefTaskShapeStyle.Text
                .OtherRefTaskRelativeSizePercentage = CInt(Me.numOtherRefTaskRelSize.Value)
                .OtherRefTaskShapeColorRGB = Me.cpOtherRefTaskColor.CurrentColor.RGB
                .OtherRefTaskText = Me.txtOtherRefTaskText.Text
                .OtherRefTaskTextAlignment = Me.cboOtherRefTaskTextAlignment.Text
            Else
                .HasOtherRefTask = False
            End If

            If Me.chkAddBaselineRefMilestone.Checked Then
                .HasBaselineRefMilestone = True
                .BaselineRefMSShapeStyle = Me.cboBaselineRefMSShapeStyle.Text
                .BaselineRefMSRelativeSizePercentage = CInt(Me.numBaselineRefMSRelSize.Value)
                .BaselineRefMSShapeColorRGB = Me.cpBLRefMSColor.CurrentColor.RGB
                .BaselineRefMSText = Me.txtBaselineRefMSText.Text
                .BaselineRefMSTextAlignment = Me.cboBaselineRefMSTextAlignment.Text
                ' The connector flag is only stored when its milestone group is enabled; otherwise
                ' it stays at the default.
                .HasBaselineRefMSConnector = Me.chkAddBaselineRefMSConnectingLine.Checked
            Else
                .HasBaselineRefMilestone = False
            End If

            If Me.chkAddDeadlineRefMilestone.Checked Then
                .HasDeadlineRefMilestone = True
                .DeadlineRefMSShapeStyle = Me.cboDeadlineRefMSShapeStyle.Text
                .DeadlineRefMSRelativeSizePercentage = CInt(Me.numDeadlineRefMSRelSize.Value)
                .DeadlineRefMSShapeColorRGB = Me.cpDLRefMSColor.CurrentColor.RGB
                .DeadlineRefMSText = Me.txtDeadlineRefMSText.Text
                .DeadlineRefMSTextAlignment = Me.cboDeadlineRefMSTextAlignment.Text
                .HasDeadlineRefMSConnector = Me.chkAddDeadlineRefMSConnectingLine.Checked
            Else
                .HasDeadlineRefMilestone = False
            End If

            If Me.chkAddOtherRefMilestone.Checked Then
                .HasOtherRefMilestone = True
                .OtherRefMSDateField = Me.cboOtherRefMSDateField.Text
                .OtherRefMSShapeStyle = Me.cboOtherRefMSShapeStyle.Text
                .OtherRefMSRelativeSizePercentage = CInt(Me.numOtherRefMSRelSize.Value)
                .OtherRefMSShapeColorRGB = Me.cpOtherRefMSColor.CurrentColor.RGB
                .OtherRefMSText = Me.txtOtherRefMSText.Text
                .OtherRefMSTextAlignment = Me.cboOtherRefMSTextAlignment.Text
                .HasOtherRefMSConnector = Me.chkAddOtherRefMSConnectingLine.Checked
            Else
                .HasOtherRefMilestone = False
            End If

        End With
    End Sub
    ''' <summary>
    ''' The order matters: option lists are filled before PopulateOptions assigns Text, so the
    ''' loaded values can be matched and validated against those lists.
    ''' </summary>
    Private Sub frmAdvancedTaskOptionsMSPLink_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'populate comboboxes
        ComboBoxPopulator.PopulateCBProgressBarPosition(Me.cboProgressBarPosition)

        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboBaselineRefTaskTextAlignment)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboBaselineRefMSTextAlignment)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboOtherRefTaskTextAlignment)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboDeadlineRefMSTextAlignment)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboOtherRefMSTextAlignment)

        Call ComboBoxPopulator.PopulateMSPPctCompleteOptions(Me.cboProjectPctCompleteField)
        Call ComboBoxPopulator.PopulateMSPStartFinishFields(Me.cboOtherRefTaskDateFields)
        Call ComboBoxPopulator.PopulateMSPDateFields(Me.cboOtherRefMSDateField)

        ' Assigning Text here raises cbos_TextChanged, so each loaded combo value is validated as
        ' it is set.
        Call PopulateOptions()
        'enable/disable controls based on checked state at load
        chkAddAdvOpt_CheckedChanged(Me.chkAddBaselineRefTask, Nothing)
        chkAddAdvOpt_CheckedChanged(Me.chkAddBaselineRefMilestone, Nothing)
        chkAddAdvOpt_CheckedChanged(Me.chkAddProgressBar, Nothing)
        chkAddAdvOpt_CheckedChanged(Me.chkAddOtherRefTask, Nothing)
        chkAddAdvOpt_CheckedChanged(Me.chkAddDeadlineRefMilestone, Nothing)
        chkAddAdvOpt_CheckedChanged(Me.chkAddOtherRefMilestone, Nothing)

        ' The three combos filled from field lists are checked once more now that both population
        ' and loading are finished.
        InputValidation.CheckComboBoxIsValidOption(Me.cboProjectPctCompleteField, True)
        InputValidation.CheckComboBoxIsValidOption(Me.cboOtherRefTaskDateFields, True)
        InputValidation.CheckComboBoxIsValidOption(Me.cboOtherRefMSDateField, True)

    End Sub

    ''' <summary>
    ''' Copies every option into its control, with RGB values turned into the colour pickers' colour
    ''' type; NumericUpDown.Value throws if a stored percentage lies outside that control's Minimum
    ''' or Maximum.
    ''' </summary>
    Private Sub PopulateOptions()

        With _advancedOps
            'PUT ALL VALUES IN FORM
            Me.chkAddProgressBar.Checked = .HasProgressBar
            Me.cpProgressBarColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.ProgressBarRGB)
            Me.cboProgressBarPosition.Text = .ProgressBarPosition
            Me.cboPctCompleteTextAlignment.Text = .PctCompleteTextAlignment
            Me.cboProjectPctCompleteField.Text = .MSPPctCompleteField

            Me.chkAddBaselineRefTask.Checked = .HasBaselineRefTask
            Me.cboBaselineRefTaskShapeStyle.Text = .BaselineRefTaskShapeStyle
            Me.numBaselineRefTaskRelSize.Value = CDec(.BaselineRefTaskRelativeSizePercentage)
            Me.cpBLRefTaskColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.BaselineRefTaskShapeColorRGB)
            Me.txtBaselineRefTaskText.Text = .BaselineRefTaskText
            Me.cboBaselineRefTaskTextAlignment.Text = .BaselineRefTaskTextAlignment

            Me.chkAddOtherRefTask.Checked = .HasOtherRefTask
            Me.cboOtherRefTaskDateFields.Text = .OtherRefTaskStartField & "/" & .OtherRefTaskFinishField
            Me.cboOtherRefTaskShapeStyle.Text = .OtherRefTaskShapeStyle
            Me.numOtherRefTaskRelSize.Value = CDec(.OtherRefTaskRelativeSizePercentage)
            Me.cpOtherRefTaskColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.OtherRefTaskShapeColorRGB)
            Me.txtOtherRefTaskText.Text = .OtherRefTaskText
            Me.cboOtherRefTaskTextAlignment.Text = .OtherRefTaskTextAlignment

            Me.chkAddBaselineRefMilestone.Checked = .HasBaselineRefMilestone
            Me.cboBaselineRefMSShapeStyle.Text = .BaselineRefMSShapeStyle
            Me.numBaselineRefMSRelSize.Value = CDec(.BaselineRefMSRelativeSizePercentage)
            Me.cpBLRefMSColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.BaselineRefMSShapeColorRGB)
            Me.txtBaselineRefMSText.Text = .BaselineRefMSText
            Me.cboBaselineRefMSTextAlignment.Text = .BaselineRefMSTextAlignment
            Me.chkAddBaselineRefMSConnectingLine.Checked = .HasBaselineRefMSConnector

            Me.chkAddDeadlineRefMilestone.Checked = .HasDeadlineRefMilestone
            Me.cboDeadlineRefMSShapeStyle.Text = .DeadlineRefMSShapeStyle
            Me.numDeadlineRefMSRelSize.Value = CDec(.DeadlineRefMSRelativeSizePercentage)
            Me.cpDLRefMSColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.DeadlineRefMSShapeColorRGB)
            Me.txtDeadlineRefMSText.Text = .DeadlineRefMSText
            Me.cboDeadlineRefMSTextAlignment.Text = .DeadlineRefMSTextAlignment
            Me.chkAddDeadlineRefMSConnectingLine.Checked = .HasDeadlineRefMSConnector

            Me.chkAddOtherRefMilestone.Checked = .HasOtherRefMilestone
            Me.cboOtherRefMSDateField.Text = CStr(.OtherRefMSDateField)
            Me.cboOtherRefMSShapeStyle.Text = .OtherRefMSShapeStyle
            Me.numOtherRefMSRelSize.Value = CDec(.OtherRefMSRelativeSizePercentage)
            Me.cpOtherRefMSColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.OtherRefMSShapeColorRGB)
            Me.txtOtherRefMSText.Text = .OtherRefMSText
            Me.cboOtherRefMSTextAlignment.Text = .OtherRefMSTextAlignment
            Me.chkAddOtherRefMSConnectingLine.Checked = .HasOtherRefMSConnector

        End With 'advanced ops are set for all controls

    End Sub

    ''' <summary>
    ''' Runs on every close, including Cancel and the window's close button, so AdvancedOps always
    ''' reflects the controls when the form is gone.
    ''' </summary>
    Private Sub frmAdvancedTaskOptionsMSPLink_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call CreateLocalAdvOpsObject()
    End Sub

    ''' <summary>
    ''' Enables or disables every sibling in the checkbox's parent container, so each group checkbox
    ''' must share its container only with the controls it governs; for example, unticking the
    ''' progress bar box disables all of its siblings while the checkbox itself stays enabled.
    ''' </summary>
    Private Sub chkAddAdvOpt_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddOtherRefTask.CheckedChanged, chkAddBaselineRefTask.CheckedChanged, chkAddProgressBar.CheckedChanged, chkAddBaselineRefMilestone.CheckedChanged, chkAddDeadlineRefMilestone.CheckedChanged, chkAddOtherRefMilestone.CheckedChanged
        ' Only checkboxes are wired to this handler, and the load handler passes one directly, so
        ' the cast always receives a CheckBox.
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        For Each ctrl As Control In chk.Parent.Controls
            If ctrl Is chk Then Continue For
            If chk.Checked Then
                ctrl.Enabled = True
            Else
                ctrl.Enabled = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-validates the combo on every text change, both while the user types and when
    ''' PopulateOptions assigns loaded values.
    ''' </summary>
    Private Sub cbos_TextChanged(sender As Object, e As EventArgs) Handles cboBaselineRefMSShapeStyle.TextChanged, cboOtherRefMSShapeStyle.TextChanged, cboDeadlineRefMSShapeStyle.TextChanged, cboOtherRefMSTextAlignment.TextChanged, cboDeadlineRefMSTextAlignment.TextChanged, cboBaselineRefMSTextAlignment.TextChanged, cboOtherRefTaskDateFields.TextChanged, cboOtherRefMSDateField.TextChanged, cboProjectPctCompleteField.TextChanged, cboOtherRefTaskTextAlignment.TextChanged, cboOtherRefTaskShapeStyle.TextChanged, cboBaselineRefTaskTextAlignment.TextChanged, cboBaselineRefTaskShapeStyle.TextChanged, cboProgressBarPosition.TextChanged, cboPctCompleteTextAlignment.TextChanged
        InputValidation.CheckComboBoxIsValidOption(CType(sender, ComboBox), True)
    End Sub
#End Region

End Class
