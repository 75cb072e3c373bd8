Imports Microsoft.Office.Tools
Imports NetOffice.MSProjectApi
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Partial Public Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl



    'Function used to replace checking for gantt ok and check for shape ok in UserInputIsOkay functions
    Private Function InputIsOkay() As Boolean
        Dim numErrors As Integer = 0
        Dim errorMsg As String
        Dim returnVar As Boolean = False

        'validations for both methods
        If dtStart.Value > dtFinish.Value And cboTaskType.Text <> "Milestone" Then
            MsgBox("The finish date cannot be before the start date. Please update start/finish dates", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "BRASATEC Presentation Professional")
            InputIsOkay = False
            Exit Function
        End If
        ' The other checks add entries to errorMsg and count them in numErrors. One combined
        ' message is shown at the end, and the result is True only when the count stays at zero.
        errorMsg = "Please correct your input for the following items: " & vbCrLf

        'Start MS Project Link fields
        If radLinkToMSP.Checked Then
            InputValidation.CheckControlInput(cboMSProjectFileNames, "Project File Name", numErrors, errorMsg, True)

            If Not InputValidation.MSPUIDInputIsOkay(txtMSPLinkUIDs.Text) Then
                errorMsg = errorMsg & "MS Project Unique IDs" & vbCrLf
                numErrors += 1
            End If

            InputValidation.CheckControlInput(cboMSPCodeField, "MS Project Task Type Field", numErrors, errorMsg, True)
            InputValidation.CheckControlInput(cboMSPNameField, "MS Project Task Text Field", numErrors, errorMsg, True)
        End If
        'end MS project link fields

        'start gantt fields
        If radDisplayGantt.Checked Then
            InputValidation.CheckControlInput(cboGanttLineStyle, "Gantt line style", numErrors, errorMsg, True)

            'additional gantt text is only checked when linked to MS Project
            If radLinkToMSP.Checked And chkAddAdditionalTextGantt.Checked Then
                InputValidation.CheckControlInput(cboMSPGanttTextField, "Additional gantt text", numErrors, errorMsg, True)
            End If
        End If
        'end gantt fields


        'Date format
        If cboDisplayDateFormat.Enabled Then InputValidation.CheckControlInput(cboDisplayDateFormat, "Date format", numErrors, errorMsg, True)

        'font and shape style validations
        If Not chkFollowLegend.Checked Then
            InputValidation.CheckControlInput(cboTaskShapeStyle, "Shape style", numErrors, errorMsg, True)
            InputValidation.CheckControlInput(cboFontSize, "Font size", numErrors, errorMsg, True)

            If Not InputValidation.FontSizeIsOkay(cboFontSize.Text) Then
                numErrors += 1
                errorMsg = errorMsg & vbCrLf & "Invalid font size."
            End If

            InputValidation.CheckControlInput(cboTextAlignment, "Text alignment", numErrors, errorMsg, True)
        Else
            'ensure that legend shape exists for the task being added...otherwise, make sure that this user is prompted
            'to choose a shape style to use for this task.
            If Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, cboTaskType.Text) Is Nothing Then ChangeStylesPanelIfLegendIsOnPage()
        End If


        'Return the result
        If numErrors > 0 Then
            MsgBox(errorMsg, MsgBoxStyle.Critical, "Presentation Professional")
            returnVar = False
        Else
            returnVar = True
        End If

        Return returnVar

    End Function

    ''' <summary>
    ''' Additional text is empty unless its box is checked, whatever the text box holds.
    ''' </summary>
    Private Function CreateGanttFormatterObject() As GanttFormatter
        Dim additionalText As String = ""

        If chkAddAdditionalTextGantt.Checked Then additionalText = txtGanttAdditionalText.Text

        ' The top margin box value is multiplied by 72 and halved before it reaches the formatter,
        ' so a value of 1 becomes 36 and 0.5 becomes 18. The line colour is passed as a raw ARGB
        ' integer, unlike ShapeStyles, which gets ARGBToRGB values.
        Return New GanttFormatter( _
                Convert.ToDouble((numUpDownTopMargin.Value * 72) / 2), _
                cboGanttLineStyle.Text, Convert.ToDouble(numGanttLineWidth.Value), _
                Me.lblGanttLineColor.BackColor.ToArgb, additionalText)
    End Function

    ''' <summary>
    ''' When linked to MS Project, the type given by the caller is replaced by the one derived from
    ''' the linked task.
    ''' </summary>
    Private Function CreateShapeStylesObject(Optional ByVal taskType As String = "") As ShapeStyles

        If taskType = "" Then taskType = cboTaskType.Text

        'if this timeline is being linked back to MS Project, we MUST know the task type before checking legend
        If radLinkToMSP.Checked Then
            'Type of task to be created
            If Split(txtMSPLinkUIDs.Text, ",").Length > 1 Then
                taskType = "Summary"
            Else
                ' The Unique ID text is used as the lookup key as typed. This branch only runs for
                ' a single ID without commas.
                Dim msp As Project = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)

                'this is kind of a stinky way of determining what type of task we are adding. It only works under the assumption that tasks added to a timeline
                'are only summary tasks (summary or subordinate) and milestones (summary or subordinate).
                taskType = "Task"
                ' Milestone is tested after Summary, so a task flagged as both ends up as
                ' "Milestone". Swapping these two lines changes the result.
                If CBool(msp.Tasks.UniqueID(txtMSPLinkUIDs.Text).Summary) Then taskType = "Summary"
                If CBool(msp.Tasks.UniqueID(txtMSPLinkUIDs.Text).Milestone) Then taskType = "Milestone"
            End If

            ' This keeps the combo in step with the derived type, so later Defaults lookups keyed
            ' by cboTaskType.Text use the linked task's type.
            If cboTaskType.Text <> taskType Then cboTaskType.Text = taskType
        End If


        'if following legend styles, feed in legend options; otherwise, feed in form values.
        'Note that when following legend styles, the shape style combobox should be disabled and so setting task
        'shape style would have no effect
        If chkFollowLegend.Checked Then
            'locate the legend shape to copy
            Dim msoShape As PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, taskType)
            'if legend is on page, create the shape styles object from legend, otherwise use the styles on the form
            If msoShape IsNot Nothing Then
                Return New ShapeStyles(msoShape)
            Else
                ' With no legend shape for this type on the slide, the form values are used, in
                ' the same argument order as the non-legend branch.
                Return New ShapeStyles(cboTaskShapeStyle.Text, radGradientFill.Checked, ColorUtilities.ARGBToRGB(Me.lblLeftShapeFillColor.BackColor.ToArgb), ColorUtilities.ARGBToRGB(Me.lblFillColor.BackColor.ToArgb), ColorUtilities.ARGBToRGB(Me.lblRightShapeFillColor.BackColor.ToArgb), radIncludeOutline.Checked, ColorUtilities.ARGBToRGB(lblOutlineColor.BackColor.ToArgb), Convert.ToDouble(numUpDownOutlineWidth.Value), chkAddTopBevel.Checked, chkAddshadow.Checked, ColorUtilities.ARGBToRGB(lblFontColor.BackColor.ToArgb), cboFontSize.Text, cboTextAlignment.Text, chkBold.Checked, chkItalic.Checked, chkUnderline.Checked)
            End If

        Else
            Return New ShapeStyles( _
               cboTaskShapeStyle.Text, radGradientFill.Checked, _
               ColorUtilities.ARGBToRGB(Me.lblLeftShapeFillColor.BackColor.ToArgb), _
               ColorUtilities.ARGBToRGB(Me.lblFillColor.BackColor.ToArgb), _
               ColorUtilities.ARGBToRGB(Me.lblRightShapeFillColor.BackColor.ToArgb), _
               radIncludeOutline.Checked, _
               ColorUtilities.ARGBToRGB(lblOutlineColor.BackColor.ToArgb), _
               Convert.ToDouble(numUpDownOutlineWidth.Value), chkAddTopBevel.Checked, chkAddshadow.Checked, _
               ColorUtilities.ARGBToRGB(lblFontColor.BackColor.ToArgb), cboFontSize.Text, _
               cboTextAlignment.Text, chkBold.Checked, chkItalic.Checked, chkUnderline.Checked)
        End If


    End Function

    Private Sub txtTaskText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTaskText.Click
        ' Only the exact placeholder is cleared, so text the user typed is kept.
        If txtTaskText.Text = "This is the text that will appear on the shape." Then txtTaskText.Text = ""
    End Sub

    ''' <summary>
    ''' One handler serves every combo that must hold one of its listed options.
    ''' </summary>
    Private Sub optionBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDisplayDateFormat.TextChanged, cboTextAlignment.TextChanged, cboGanttLineStyle.TextChanged, cboMSPCodeField.TextChanged, cboMSPNameField.TextChanged, cboMSProjectFileNames.TextChanged, cboMSPGanttTextField.TextChanged
        InputValidation.CheckComboBoxIsValidOption(sender, True)
    End Sub

    Private Sub cboFontSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.TextChanged
        If Not InputValidation.FontSizeIsOkay(cboFontSize.Text) Then
            ' A pink background flags the bad size, and leaving here means an invalid size is
            ' never written to the defaults.
            cboFontSize.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
            Exit Sub
        Else
            cboFontSize.BackColor = Color.White
        End If

        ' Any exception from the lookup or conversion is discarded. The typed size stays on the
        ' form even if the default is not stored.
        Try

            Globals.PresentationPro.Defaults(cboTaskType.Text).FontSize = CDbl(cboFontSize.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DisplayDates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkStartDateLeft.CheckedChanged, chkStartDateRight.CheckedChanged, chkFinishDateLeft.CheckedChanged, chkFinishDateRight.CheckedChanged
        Dim checkedItem As Boolean = False

        'One can have up to two dates per side of task

        'Note: If two left items are checked, and I uncheck one, then chkFinishDateLeft_CheckChanged will still cycle
        'through code because check state has not changed yet
        Dim senderControl As CheckBox = DirectCast(sender, CheckBox)

        ' At most one date per side: checking start or finish on a side clears the other on that
        ' side. The cleared box re-enters this handler, but its branch does nothing when
        ' unchecked, so there is no loop.
        Select Case senderControl.Name
            Case "chkStartDateLeft"
                If chkStartDateLeft.Checked Then chkFinishDateLeft.Checked = False
            Case "chkFinishDateLeft"
                If chkFinishDateLeft.Checked Then chkStartDateLeft.Checked = False
            Case "chkStartDateRight"
                If chkStartDateRight.Checked Then chkFinishDateRight.Checked = False
            Case "chkFinishDateRight"
                If chkFinishDateRight.Checked Then chkStartDateRight.Checked = False
        End Select


        'if dates displayed, then enable display date format options
        If chkStartDateLeft.Checked Then checkedItem = True
        If chkFinishDateLeft.Checked Then checkedItem = True
        If chkFinishDateRight.Checked Then checkedItem = True
        If chkStartDateRight.Checked Then checkedItem = True

        ' The date format combo is enabled only when any of the four date boxes is checked.
        If checkedItem Then
            cboDisplayDateFormat.Enabled = True
        Else
            cboDisplayDateFormat.Enabled = False
        End If


    End Sub


    ''' <summary>
    ''' Manual entry and MS Project link use different dialogs. Both store their result in advOps.
    ''' </summary>
    Private Sub btnShowAdvancedOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAdvancedOptions.Click
        If radManuallyEntry.Checked Then
            GetManualEntryAdvancedOps()
        Else
            GetMSPEntryAdvancedOps()
        End If
    End Sub

    Private Sub GetManualEntryAdvancedOps()
        Dim frmAO As New frmAdvancedTaskOptions
        Dim isMilestone As Boolean

        ' The form is prefilled only when a previous dialog produced options. NumericUpDown and
        ' DateTimePicker throw if an assigned value lies outside their Minimum/Maximum or
        ' MinDate/MaxDate.
        If Not advOps Is Nothing Then
            'if any advanced options previously chosen for this task, prepopulate fields with these values
            frmAO.chkAddProgressBar.Checked = advOps.HasProgressBar
            frmAO.cboProgressBarPosition.Text = advOps.ProgressBarPosition
            frmAO.cboPctCompleteTextAlignment.Text = advOps.PctCompleteTextAlignment
            frmAO.chkAutoCalcPctComplete.Checked = advOps.AutoCalcPctCpt
            frmAO.numUpDownPctComplete.Value = advOps.PctComplete
            ' Formats are applied before the date values are assigned. The milestone reference
            ' date reuses the finish date format.
            frmAO.dtRefTaskStart.CustomFormat = dtStart.CustomFormat
            frmAO.dtRefTaskFinish.CustomFormat = dtFinish.CustomFormat
            frmAO.dtRefMSDate.CustomFormat = dtFinish.CustomFormat
            frmAO.dtRefTaskStart.Value = advOps.OtherRefTaskStart
            frmAO.dtRefTaskFinish.Value = advOps.OtherRefTaskFinish
            frmAO.cboRefTaskShapeStyle.Text = advOps.OtherRefTaskShapeStyle
            frmAO.numUpDownRefTaskRelSize.Value = advOps.OtherRefTaskRelativeSizePercentage
            frmAO.txtRefTaskText.Text = advOps.OtherRefTaskText
            frmAO.cboRefTaskTextAlignment.Text = advOps.OtherRefTaskTextAlignment
            frmAO.dtRefMSDate.Value = advOps.OtherRefMSDate
            frmAO.cboRefMSShapeStyle.Text = advOps.OtherRefMSShapeStyle
            frmAO.numUpDownRefMSRelSize.Value = advOps.OtherRefMSRelativeSizePercentage
            frmAO.txtRefMSText.Text = advOps.OtherRefMSText
            frmAO.cboRefMSTextAlignment.Text = advOps.OtherRefMSTextAlignment
            frmAO.chkAddRefMSConnectingLine.Checked = advOps.HasOtherRefMSConnector

            'figure out which reference fields to show on form
            isMilestone = cboTaskType.Text.ToLower = "milestone"
            If Not isMilestone Then
                frmAO.chkAddRefMilestone.Checked = False
                frmAO.grpRefMS.Enabled = False
                frmAO.grpRefTask.Enabled = True
                frmAO.chkAddRefTask.Checked = advOps.HasOtherRefTask
            Else
                frmAO.chkAddRefTask.Checked = False
                frmAO.grpRefTask.Enabled = False
                frmAO.grpRefMS.Enabled = True
                frmAO.chkAddRefMilestone.Checked = advOps.HasOtherRefMilestone
            End If
        End If

        'set task type
        frmAO.TaskType = cboTaskType.Text

        'display dialog
        frmAO.ShowDialog()

        'get advanced ops object. The form rebuilds it from its controls whenever it closes, including
        'when the dialog is cancelled, so advOps takes whatever the dialog showed at that point
        advOps = frmAO._advancedOps

    End Sub

    Private Sub GetMSPEntryAdvancedOps()

        'create new form
        Dim frm As New frmAdvancedTaskOptionsMSPLink

        'Copy values currently in advOPs object to form
        If Not advOps Is Nothing Then
            frm.AdvancedOps = advOps
        End If

        'display the form
        frm.ShowDialog()


        'get advanced ops object. The form rebuilds it from its controls whenever it closes, including
        'when the dialog is cancelled, so advOps takes whatever the dialog showed at that point

        advOps = frm.AdvancedOps
    End Sub

    ''' <summary>
    ''' Defaults are keyed by the current task type text. Any failure is discarded.
    ''' </summary>
    Private Sub fillType_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radSolidFill.CheckedChanged, radGradientFill.CheckedChanged
        Try

            If radSolidFill.Checked Then
                Globals.PresentationPro.Defaults(cboTaskType.Text).GradientFill = False
            Else
                Globals.PresentationPro.Defaults(cboTaskType.Text).GradientFill = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub fillColor_BackColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblRightShapeFillColor.BackColorChanged, lblOutlineColor.BackColorChanged, lblLeftShapeFillColor.BackColorChanged, lblFontColor.BackColorChanged, lblFillColor.BackColorChanged
        ' While firstTimeOpening is set, colour changes are not written back, so filling the form
        ' does not overwrite the stored defaults.
        If firstTimeOpening Then Exit Sub

        Try
            'set value in settings
            Dim senderControl As Label = DirectCast(sender, Label)

            Select Case senderControl.Name
                Case "lblRightShapeFillColor"
                    ' Defaults keep the full ARGB value. ShapeStyles receives the ARGBToRGB form
                    ' of the same colours.
                    Globals.PresentationPro.Defaults(cboTaskType.Text).RightShapeARGB = lblRightShapeFillColor.BackColor.ToArgb
                Case "lblOutlineColor"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).OutlineColorARGB = lblOutlineColor.BackColor.ToArgb
                Case "lblLeftShapeFillColor"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).LeftShapeARGB = lblLeftShapeFillColor.BackColor.ToArgb
                Case "lblFillColor"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).MainShapeARGB = lblFillColor.BackColor.ToArgb
                Case "lblFontColor"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).FontColorARGB = lblFontColor.BackColor.ToArgb
            End Select


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the colour and outline handlers, this one has no firstTimeOpening guard, so changes
    ''' made in code are saved too.
    ''' </summary>
    Private Sub fontEffects_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUnderline.CheckedChanged, chkItalic.CheckedChanged, chkBold.CheckedChanged
        Try
            Dim senderControl As CheckBox = DirectCast(sender, CheckBox)

            Select Case senderControl.Name
                Case "chkBold"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).FontBold = chkBold.Checked
                Case "chkItalic"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).FontItalic = chkItalic.Checked
                Case "chkUnderline"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).FontUnderline = chkUnderline.Checked
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub numUpDownOutlineWidth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numUpDownOutlineWidth.ValueChanged
        If firstTimeOpening Then Exit Sub

        Try
            Globals.PresentationPro.Defaults(cboTaskType.Text).OutlineWidth = Convert.ToDouble(numUpDownOutlineWidth.Value)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub effects_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAddshadow.CheckedChanged, chkAddTopBevel.CheckedChanged
        Try
            Dim senderControl As CheckBox = DirectCast(sender, CheckBox)

            Select Case senderControl.Name
                Case "chkAddTopBevel"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).TopBevel = chkAddTopBevel.Checked
                Case "chkAddshadow"
                    Globals.PresentationPro.Defaults(cboTaskType.Text).shadow = chkAddshadow.Checked
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radManuallyEnterDates_CheckedChanged(sender As Object, e As EventArgs) Handles radManuallyEntry.CheckedChanged
        If radManuallyEntry.Checked Then
            panelManualEntry.Visible = True
            ' Positions scale with ScalePct. At 1.25 Left is CInt(13.75) = 14 and Top is
            ' CInt(42.5) = 42, because CInt rounds halves to even.
            panelManualEntry.Left = CInt(11 * Globals.PresentationPro.ScalePct)
            panelManualEntry.Top = CInt(34 * Globals.PresentationPro.ScalePct)
            panelManualEntry.BringToFront()

            panelMSProjectLink.Visible = False
            panelMSProjectLink.SendToBack()


            'first time opening the basic task tools, the height of the ms project link panel is not known, so 
            'change removal of height based off of actual height of the ms project link panel if opening for first time,
            'or based off of a static height if not
            If firstTimeOpening Then
                ' Panel2 height must stay balanced with the other branch: it adds 40 * ScalePct,
                ' and this removes 40 * ScalePct except on first opening, where the measured panel
                ' height plus 5 * ScalePct is used. At ScalePct 1.5 the step is 60.
                basicsSplitContainer.AddPanel2Height(-(panelMSProjectLink.Height + 5 * Globals.PresentationPro.ScalePct))
            Else
                basicsSplitContainer.AddPanel2Height(-(40 * Globals.PresentationPro.ScalePct))
            End If

            ' The extra 30 * ScalePct for milestones is removed here and added back in the link
            ' branch, based on the task type at toggle time.
            If Trim(cboTaskType.Text.ToLower) = "milestone" Then basicsSplitContainer.AddPanel2Height(-(30 * Globals.PresentationPro.ScalePct))

            'Gantt textbox shows, gantt combobox hides
            Me.lblMSPGanttTextField.Visible = False
            Me.cboMSPGanttTextField.Visible = False
            Me.txtGanttAdditionalText.Visible = True


            'Focus on first task
            Me.cboTaskType.Focus()

            'Put the legend shape styles in the drop down boxes
            ComboBoxPopulator.PopulateLegendShapeStyles(cboTaskShapeStyle, cboTaskType.Text)

            'Move label and combobox displaying text alignment below the manual entry panel
            Me.lblBasicsTextAlignment.Top = CInt(Me.panelManualEntry.Top + Me.panelManualEntry.Height + 5 * Globals.PresentationPro.ScalePct)
            Me.cboTextAlignment.Top = CInt(Me.panelManualEntry.Top + Me.panelManualEntry.Height + 5 * Globals.PresentationPro.ScalePct)
        Else
            panelManualEntry.Visible = False
            panelManualEntry.SendToBack()

            panelMSProjectLink.Visible = True
            panelMSProjectLink.BringToFront()

            panelMSProjectLink.Left = CInt(11 * Globals.PresentationPro.ScalePct)
            panelMSProjectLink.Top = CInt(34 * Globals.PresentationPro.ScalePct)

            ' These 40 and 30 amounts must match the ones removed in the manual branch.
            basicsSplitContainer.AddPanel2Height(40 * Globals.PresentationPro.ScalePct)
            If Trim(Me.cboTaskType.Text.ToLower) = "milestone" Then basicsSplitContainer.AddPanel2Height(30 * Globals.PresentationPro.ScalePct)

            Me.lblMSPGanttTextField.Visible = True
            Me.cboMSPGanttTextField.Visible = True
            Me.txtGanttAdditionalText.Visible = False

            'Focus on first task
            Me.cboMSProjectFileNames.Focus()

            'Put all of the shape styles in the drop down boxes (vs. just the legend ones)
            ComboBoxPopulator.PopulateAllShapeStyles(cboTaskShapeStyle)

            'Move label and combobox displaying text alignment below the MS Project link panel
            Me.lblBasicsTextAlignment.Top = Me.panelMSProjectLink.Top + Me.panelMSProjectLink.Height + 5 * Globals.PresentationPro.ScalePct
            Me.cboTextAlignment.Top = Me.panelMSProjectLink.Top + Me.panelMSProjectLink.Height + 5 * Globals.PresentationPro.ScalePct

        End If
    End Sub


    Private Sub btnBrowseForMSPFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseForMSPFile.Click
        Dim strFileName As String = ""
        Dim boolColContains As Boolean = False


        'get user-selected file and check if list box already contains the file name
        strFileName = MSPUtilities.BrowseForProjectFile()
        ' An empty name is never added or selected, and a name already in the list is selected
        ' without being added again.
        For i As Integer = 0 To Me.cboMSProjectFileNames.Items.Count - 1
            If strFileName = Me.cboMSProjectFileNames.Items(i) Then boolColContains = True
        Next

        'if it is not already there, add it...
        If strFileName <> "" And boolColContains = False Then     'add only if the item does not exist in selection
            Me.cboMSProjectFileNames.Items.Add(strFileName)

        End If

        'and either way, update the selected index to the selected file
        If strFileName <> "" Then Me.cboMSProjectFileNames.Text = strFileName


    End Sub

    Private Sub txtMSPLinkUIDs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMSPLinkUIDs.Click
        ' The placeholder is cleared only when the text matches it exactly.
        If Me.txtMSPLinkUIDs.Text = "Enter Unique IDs (if multiple, separate by commas)" Then Me.txtMSPLinkUIDs.Text = ""
    End Sub

    Private Sub txtMSPLinkUIDs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMSPLinkUIDs.TextChanged
        If Not InputValidation.MSPUIDInputIsOkay(txtMSPLinkUIDs.Text) Then
            ' Empty text and the placeholder fail validation but are not shown in pink.
            If txtMSPLinkUIDs.Text <> "" And txtMSPLinkUIDs.Text <> "Enter Unique IDs (if multiple, separate by commas)" Then
                txtMSPLinkUIDs.BackColor = ColorTranslator.FromHtml("#FF9999")
            Else
                txtMSPLinkUIDs.BackColor = Color.White
            End If

            Exit Sub
        End If

        txtMSPLinkUIDs.BackColor = Color.White
    End Sub

    Private Sub btnSeeDisplayExamples_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSeeDisplayExamples.Click
        Dim frm As New frmDisplayExamples

        frm.ShowDialog()
        frm.Dispose()


    End Sub

End Class

Partial Public Class TimelineToolsHost

    Private Sub TimelineToolsHost_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The WPF child exists only after Load. Before that the designer leaves Child as Nothing,
        ' and TimelineToolsWPF returns Nothing.
        Me.ElementHost1.Child = New TimelineToolsWPF
        PPTUtilities.SetScalePct(Me)
    End Sub

    Public ReadOnly Property TimelineToolsWPF() As TimelineToolsWPF
        Get
            ' CType of a Nothing child returns Nothing rather than throwing.
            Return CType(Me.ElementHost1.Child, TimelineToolsWPF)
        End Get
    End Property

End Class

Public Class TimelineToolsTaskPane
    Implements IDisposable

    'Holds pointer to task pane
    Public WithEvents Pane As CustomTaskPane
    Public Presentation As PowerPoint.Presentation
    Public TimelineTools As TimelineToolsHost

    Public Sub New(pres As PowerPoint.Presentation)

        'Save presentation this task pane object is linked to by the end user. This is either the presentation that has the same
        'name as the currently active presentation, or nothing if there is no active presentation. If nothing, the methods executed by this
        'object should still work with only slight modifications (e.g., when a new clean chart/picture shape is inserted, it is not necessarily inserted into an existing presentation, but rather a new presentation.
        Me.Presentation = pres

        'instantiate object
        TimelineTools = New TimelineToolsHost

        'Link task pane object to pres so that user's selections in the Timeline Tools Task Pane are specified for a presentation
        If pres Is Nothing Then
            ' Without a presentation the pane is added without a window. Otherwise it is bound to
            ' the active window of that presentation's application.
            Pane = Globals.PresentationPro.CustomTaskPanes.Add(TimelineTools, "Timeline Tools")
        Else

            Pane = Globals.PresentationPro.CustomTaskPanes.Add(TimelineTools, "Timeline Tools", pres.Application.ActiveWindow)
        End If

        ' This reads the ScalePct already held globally. The host's own SetScalePct runs only when
        ' the host loads. At ScalePct 1.5 the width is 480.
        Pane.Width = CInt(320 * Globals.PresentationPro.ScalePct)
    End Sub
    Private Sub TimelineToolsTaskPane_VisibleChanged(sender As Object, e As EventArgs) Handles Pane.VisibleChanged

        ' The WPF content is reloaded every time the pane becomes visible, not only the first
        ' time.
        If Pane.Visible Then
            Me.TimelineTools.TimelineToolsWPF.LoadTaskPane()
        End If
    End Sub

    ''' <summary>
    ''' Disposing the pane before the host matches the order they were attached. Called with False,
    ''' this does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Me.Pane.Dispose()
            Me.TimelineTools.Dispose()
            Me.Presentation = Nothing
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared here, so this only prevents a base finalizer from running after
        ' explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub


End Class
