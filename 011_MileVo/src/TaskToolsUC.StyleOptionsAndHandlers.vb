' Keeps the task-building panel's style options, date formats and layout in step with the chosen
' task type, and turns the panel's inputs into a shape on the active PowerPoint slide. Changing
' the task type rebuilds the shape-style list, reloads that type's saved legend defaults and
' checks whether the slide already holds a legend for it. Most handlers move or resize controls by
' fixed offsets multiplied by Globals.PresentationPro.ScalePct. They then record the change in the
' split-container wrappers, and MoveMainButton places btnMake below everything. btnMake_Click
' validates the inputs, creates or edits the task shape, then adds dates, Gantt formatting,
' progress bars, reference shapes, alignment and an optional legend.
Imports Microsoft.Office.Interop.PowerPoint
Imports FentaLin

Partial Public Class TaskToolsUC
    Inherits UserControl

#Region "Form functions"

#Region "Form functions - General"

    ''' <summary>
    ''' Shows and ticks chkFollowLegend when Legend.ReturnLegendShape finds a legend for the current
    ''' task type on the active slide. Otherwise it hides the box and pulls the controls below it up
    ''' by 30 scaled units. With ScalePct 2 the pull is 60 pixels. Changing Checked raises
    ''' chkFollowTaskLegend_CheckedChanged, which lays these controls out again, so the extra shifts
    ''' here apply on top of that layout.
    ''' </summary>
    Private Sub ChangeStylesPanelIfLegendIsOnPage()
        If Legend.ReturnLegendShape(GetActivePpt(), GetActiveSlideID(), cboTaskType.Text) IsNot Nothing Then
            chkFollowLegend.Visible = True
            chkFollowLegend.Checked = True
        Else
            ' Runs only when the box was showing, so the space it used is given back once per
            ' visible-to-hidden change.
            If chkFollowLegend.Visible = True Then
                chkFollowLegend.Checked = False
                chkFollowLegend.Visible = False

                chkAddLegend.Top -= 30 * Globals.PresentationPro.ScalePct
                tabShapeStyles.Top -= 30 * Globals.PresentationPro.ScalePct

                If spltShapeStyles.Panel2Collapsed = False Then
                    spltShapeStyles.Height -= 30 * Globals.PresentationPro.ScalePct
                End If

                ' On first opening the wrapper's stored Panel2 height has to shrink as well, since
                ' the live splitter height alone is not what it tracks yet.
                If firstTimeOpening = True Then
                    shapeStylesSplitContainer.AddPanel2Height(-30 * Globals.PresentationPro.ScalePct)
                End If
            End If

            ' After the block above, Checked is already False, so this second shift only runs on
            ' first opening. It applies the same 30-unit pull a second time.
            If chkFollowLegend.Checked = True Or firstTimeOpening = True Then
                chkFollowLegend.Checked = False
                chkFollowLegend.Visible = False

                chkAddLegend.Top -= 30 * Globals.PresentationPro.ScalePct
                tabShapeStyles.Top -= 30 * Globals.PresentationPro.ScalePct

                If spltShapeStyles.Panel2Collapsed = False Then
                    spltShapeStyles.Height -= 30 * Globals.PresentationPro.ScalePct
                End If

                If firstTimeOpening = True Then
                    shapeStylesSplitContainer.AddPanel2Height(-30 * Globals.PresentationPro.ScalePct)
                End If
            End If
        End If

        ' Placed last so btnMake is positioned after every height change above.
        MoveMainButton()
    End Sub

    ''' <summary>
    ''' Chooses the date-format list from the timeline format, ignoring case, and selects the saved
    ''' default for it. "Daily &amp; Hourly" gives the hourly list, while "monthly" or any unknown
    ''' text gives the short list. The argument must not be Nothing, because ToLower is called on
    ''' it.
    ''' </summary>
    Private Sub PopulateDateFormatCombobox(ByVal timelineFormat As String)
        Select Case timelineFormat.ToLower
            Case "monthly & daily", "daily"
                ComboBoxPopulator.PopulateDateFormatDaily(cboDisplayDateFormat)
                cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.DailyDateFormat
            Case "daily & hourly", "hourly"
                ComboBoxPopulator.PopulateDateFormatHourly(cboDisplayDateFormat)
                cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.HourlyDateFormat
            Case Else
                ComboBoxPopulator.PopulateDateFormatShort(cboDisplayDateFormat)
                cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.ShortDateFormat
        End Select
    End Sub


    ''' <summary>
    ''' Sets btnMake just under the shape-styles splitter, with a 5-unit scaled gap. For example,
    ''' with Top 100, Height 200 and ScalePct 2, it lands at 310, and then 320 because of the extra
    ''' 10 pixels added whenever scaling is not 1.
    ''' </summary>
    Public Sub MoveMainButton()
        btnMake.Top = spltShapeStyles.Top + spltShapeStyles.Height + (5 * Globals.PresentationPro.ScalePct)

        If Globals.PresentationPro.ScalePct <> 1 Then
            btnMake.Top += 10
        End If
    End Sub

#End Region

#Region "Form functions - Shape styles"

    ''' <summary>
    ''' Loads the saved legend defaults for the current task type into the style controls. Colours
    ''' are stored as packed ARGB integers. Any exception leaves the controls as far as they got,
    ''' for example a NumericUpDown raising ArgumentOutOfRangeException on an outline width outside
    ''' its range.
    ''' </summary>
    Private Sub PopulateShapeStyleOptions(ByVal prez As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal slideId As Integer)
        Try
            With Globals.PresentationPro.Defaults.LegendDefaults(cboTaskType.Text)

                lblFillColor.BackColor = System.Drawing.Color.FromArgb(.MainShapeARGB)
                lblLeftShapeFillColor.BackColor = System.Drawing.Color.FromArgb(.LeftShapeARGB)
                lblRightShapeFillColor.BackColor = System.Drawing.Color.FromArgb(.RightShapeARGB)

                ' Checking either radio button raises Outline_CheckedChanged, which enables or
                ' disables the outline controls and writes IncludeOutline back to these same
                ' defaults.
                If .GradientFill = True Then
                    radGradientFill.Checked = True
                Else
                    radSolidFill.Checked = True
                End If

                lblOutlineColor.BackColor = System.Drawing.Color.FromArgb(.OutlineColorARGB)
                numUpDownOutlineWidth.Value = .OutlineWidth
                If .IncludeOutline = True Then
                    radIncludeOutline.Checked = True
                    numUpDownOutlineWidth.Value = .OutlineWidth
                Else
                    radNoOutline.Checked = True
                End If

                chkAddTopBevel.Checked = .TopBevel

                chkAddshadow.Checked = .shadow

                lblFontColor.BackColor = System.Drawing.Color.FromArgb(.FontColorARGB)
                cboFontSize.Text = (.FontSize)
                chkBold.Checked = .FontBold
                chkItalic.Checked = .FontItalic
                chkUnderline.Checked = .FontUnderline
            End With
        Catch ex As Exception
        End Try
        
    End Sub


#End Region

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Collapses the styles area to a short strip holding only chkFollowLegend, or restores the
    ''' legend checkbox and the style tabs below it. Heights are set on the live splitter when
    ''' Panel2 is open. When Panel2 is collapsed they go into the wrapper's Panel2ExpandedHeight so
    ''' that reopening uses the new size.
    ''' </summary>
    Private Sub chkFollowTaskLegend_CheckedChanged(sender As Object, e As EventArgs) Handles chkFollowLegend.CheckedChanged
        If chkFollowLegend.Checked Then
            chkFollowLegend.Visible = True
            chkFollowLegend.Top = 10 * Globals.PresentationPro.ScalePct
            chkAddLegend.Visible = False
            tabShapeStyles.Visible = False


            If spltShapeStyles.Panel2Collapsed = False Then
                ' With ScalePct 1 the open splitter becomes 65 pixels tall, just enough for the
                ' checkbox at Top 10.
                spltShapeStyles.Height = 65 * Globals.PresentationPro.ScalePct
            Else
                ' Stores the expanded height net of the splitter distance and a 10-unit margin.
                ' With SplitterDistance 25 and ScalePct 1, that is 65 - 25 - 10 = 30.
                shapeStylesSplitContainer.Panel2ExpandedHeight = (65 * Globals.PresentationPro.ScalePct - spltShapeStyles.SplitterDistance - (10 * Globals.PresentationPro.ScalePct))
            End If

        Else
            chkAddLegend.Visible = True
            ' Stacks chkAddLegend and then the tabs 30 scaled units apart, starting from
            ' chkFollowLegend.
            chkAddLegend.Top = chkFollowLegend.Top + 30 * Globals.PresentationPro.ScalePct
            tabShapeStyles.Visible = True
            tabShapeStyles.Top = chkAddLegend.Top + 30 * Globals.PresentationPro.ScalePct

            If spltShapeStyles.Panel2Collapsed = False Then
                ' Grows by the restored controls' heights plus one 30-unit gap, which reverses the
                ' collapse done in the other branch.
                spltShapeStyles.Height += chkAddLegend.Height + 30 * Globals.PresentationPro.ScalePct + tabShapeStyles.Height
            Else
                shapeStylesSplitContainer.Panel2ExpandedHeight += chkAddLegend.Height + 30 * Globals.PresentationPro.ScalePct + tabShapeStyles.Height - (spltShapeStyles.SplitterDistance + 10 * Globals.PresentationPro.ScalePct)
            End If

        End If

        ' Clears chkAddLegend on every toggle, so a new legend is only added when the user ticks
        ' it again after this point.
        chkAddLegend.Checked = False
        MoveMainButton()
        btnMake.BringToFront()
    End Sub

    ''' <summary>
    ''' Shared by both outline radios, so a switch between them may run it once for each button. It
    ''' enables the outline colour and width only when outline is included, then saves the choice
    ''' into the task type's legend defaults. A failed save is ignored.
    ''' </summary>
    Private Sub Outline_CheckedChanged(sender As Object, e As EventArgs) Handles radIncludeOutline.CheckedChanged, radNoOutline.CheckedChanged
        If radNoOutline.Checked = True Then
            btnSelectOutlineColor.Enabled = False
            numUpDownOutlineWidth.Enabled = False
        Else
            btnSelectOutlineColor.Enabled = True
            numUpDownOutlineWidth.Enabled = True
        End If

        Try
            Globals.PresentationPro.Defaults.LegendDefaults(cboTaskType.Text).IncludeOutline = radIncludeOutline.Checked
        Catch ex As Exception
            'Couldn't save settings
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all six colour buttons and picks the target label from the sender's Name.
    ''' The picker starts from the label's current colour. Its lblSelectedColor is copied back after
    ''' ShowDialog without looking at the dialog result.
    ''' </summary>
    Private Sub btnSelectFillColor_Click(sender As Object, e As EventArgs) Handles btnSelectFillColor.Click, btnSelectOutlineColor.Click, btnSelectFontColor.Click, btnSelectGanttLineColor.Click, btnSelectLeftShapeColor.Click, btnSelectRightShapeColor.Click
        Dim frmColorPicker As New frmColorPicker
        Select Case DirectCast(sender, Button).Name
            Case "btnSelectFillColor"
                frmColorPicker.lblSelectedColor.BackColor = lblFillColor.BackColor
                frmColorPicker.ShowDialog()
                lblFillColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectOutlineColor"
                frmColorPicker.lblSelectedColor.BackColor = lblOutlineColor.BackColor
                frmColorPicker.ShowDialog()
                lblOutlineColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectFontColor"
                frmColorPicker.lblSelectedColor.BackColor = lblFontColor.BackColor
                frmColorPicker.ShowDialog()
                lblFontColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectGanttLineColor"
                frmColorPicker.lblSelectedColor.BackColor = lblGanttLineColor.BackColor
                frmColorPicker.ShowDialog()
                lblGanttLineColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectLeftShapeColor"
                frmColorPicker.lblSelectedColor.BackColor = lblLeftShapeFillColor.BackColor
                frmColorPicker.ShowDialog()
                lblLeftShapeFillColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectRightShapeColor"
                frmColorPicker.lblSelectedColor.BackColor = lblRightShapeFillColor.BackColor
                frmColorPicker.ShowDialog()
                lblRightShapeFillColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
        End Select
        ' The modal form is disposed explicitly because ShowDialog does not dispose it on close.
        frmColorPicker.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the shape-style list for the task type. "Task" and "Summary" get the bar styles,
    ''' "Milestone" gets single-shape styles, and any other text gets both sets. Each list is
    ''' non-empty, so Items(0) below always exists.
    ''' </summary>
    Private Sub cboTaskType_TextChanged(sender As Object, e As EventArgs) Handles cboTaskType.TextChanged
        With cboTaskShapeStyle
            .Items.Clear()
            Select Case cboTaskType.Text
                Case "Task", "Summary"
                    .Items.Add("Rectangle")
                    .Items.Add("Rounded Rectangle")
                    .Items.Add("Circles W/Bar")
                    .Items.Add("Diamonds W/Bar")
                    .Items.Add("Up Triangles W/Bar")
                    .Items.Add("Down Triangles W/Bar")
                    .Items.Add("Up Arrows W/Bar")
                    .Items.Add("Down Arrows W/Bar")
                    .Items.Add("Stars W/Bar")
                    ' Called in every branch so the start-date row is hidden or restored to match
                    ' the new type.
                    AdjustTaskBasicsIfMilestoneIsSelected()
                Case "Milestone"
                    .Items.Add("Diamond")
                    .Items.Add("Star")
                    .Items.Add("Up Triangle")
                    .Items.Add("Down Triangle")
                    .Items.Add("Circle/Oval")
                    .Items.Add("Up Arrow")
                    .Items.Add("Down Arrow")
                    AdjustTaskBasicsIfMilestoneIsSelected()
                Case Else
                    .Items.Add("Rectangle")
                    .Items.Add("Rounded Rectangle")
                    .Items.Add("Circles W/Bar")
                    .Items.Add("Diamonds W/Bar")
                    .Items.Add("Up Triangles W/Bar")
                    .Items.Add("Down Triangles W/Bar")
                    .Items.Add("Up Arrows W/Bar")
                    .Items.Add("Down Arrows W/Bar")
                    .Items.Add("Stars W/Bar")
                    .Items.Add("Diamond")
                    .Items.Add("Star")
                    .Items.Add("Up Triangle")
                    .Items.Add("Down Triangle")
                    .Items.Add("Circle/Oval")
                    .Items.Add("Up Arrow")
                    .Items.Add("Down Arrow")

                    AdjustTaskBasicsIfMilestoneIsSelected()
            End Select
        End With

        ' Skipped on first opening, where the form's own setup fills these values. Selecting the
        ' first style raises cboTaskShapeStyle_TextChanged before the defaults and legend state
        ' are reloaded.
        If firstTimeOpening = False Then
            cboTaskShapeStyle.Text = cboTaskShapeStyle.Items(0)
            PopulateShapeStyleOptions(GetActivePpt(), GetActiveSlideID())
            FormatTaskToolsToLastTask()
            ChangeStylesPanelIfLegendIsOnPage()
        End If
    End Sub

    ''' <summary>
    ''' Hides the start date for milestones and moves the finish date and text rows up by 30 scaled
    ''' units. It reverses this for other types. The label text "Milestone date:" marks the current
    ''' state, so repeated calls for the same type do not shift the rows again.
    ''' </summary>
    Private Sub AdjustTaskBasicsIfMilestoneIsSelected()
        If cboTaskType.Text.ToLower = "milestone" Then
            If lblTaskFinish.Text <> "Milestone date:" Then
                dtStart.Enabled = False
                dtStart.Visible = False
                lblStart.Visible = False
                lblTaskFinish.Top -= 30 * Globals.PresentationPro.ScalePct
                dtFinish.Top -= 30 * Globals.PresentationPro.ScalePct
                lblTaskText.Top -= 30 * Globals.PresentationPro.ScalePct
                txtTaskText.Top -= 30 * Globals.PresentationPro.ScalePct
                panelManualEntry.Height -= 30 * Globals.PresentationPro.ScalePct
                ' The alignment controls sit directly under panelManualEntry, with a 5-unit gap,
                ' only in manual-entry mode. Only then does the basics container's Panel2 change
                ' height too.
                If radManuallyEntry.Checked = True Then
                    lblBasicsTextAlignment.Top = panelManualEntry.Top + panelManualEntry.Height + (5 * Globals.PresentationPro.ScalePct)
                    cboTextAlignment.Top = panelManualEntry.Top + panelManualEntry.Height + (5 * Globals.PresentationPro.ScalePct)
                    basicsSplitContainer.AddPanel2Height(-30 * Globals.PresentationPro.ScalePct)
                End If
                lblTaskFinish.Text = "Milestone date:"
            End If
        Else
            If lblTaskFinish.Text = "Milestone date:" Then
                dtStart.Enabled = True
                dtStart.Visible = True
                lblStart.Visible = True
                lblTaskFinish.Top += 30 * Globals.PresentationPro.ScalePct
                dtFinish.Top += 30 * Globals.PresentationPro.ScalePct
                lblTaskText.Top += 30 * Globals.PresentationPro.ScalePct
                txtTaskText.Top += 30 * Globals.PresentationPro.ScalePct
                panelManualEntry.Height += 30 * Globals.PresentationPro.ScalePct
                If radManuallyEntry.Checked = True Then
                    lblBasicsTextAlignment.Top = panelManualEntry.Top + panelManualEntry.Height + (5 * Globals.PresentationPro.ScalePct)
                    cboTextAlignment.Top = panelManualEntry.Top + panelManualEntry.Height + (5 * Globals.PresentationPro.ScalePct)
                    basicsSplitContainer.AddPanel2Height(30 * Globals.PresentationPro.ScalePct)
                End If
                lblTaskFinish.Text = "Finish date:"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the Gantt options in waterfall mode and shrinks the display panel by the group's
    ''' height plus 20 scaled units. A 100-pixel group at ScalePct 1 frees 120. When Panel2 is
    ''' collapsed, only the stored expanded height changes.
    ''' </summary>
    Private Sub radWaterfall_CheckedChanged(sender As Object, e As EventArgs) Handles radWaterfall.CheckedChanged
        If radWaterfall.Checked = True Then
            grpGanttOptions.Visible = False
            If spltDisplayType.Panel2Collapsed = True Then
                displaySplitContainer.Panel2ExpandedHeight -= grpGanttOptions.Height + 20 * Globals.PresentationPro.ScalePct
            Else
                displaySplitContainer.AddPanel2Height(-1 * (grpGanttOptions.Height + 20 * Globals.PresentationPro.ScalePct))
            End If

        Else
            grpGanttOptions.Visible = True
            If spltDisplayType.Panel2Collapsed = True Then
                displaySplitContainer.Panel2ExpandedHeight += grpGanttOptions.Height + 20 * Globals.PresentationPro.ScalePct
            Else
                displaySplitContainer.AddPanel2Height(grpGanttOptions.Height + 20 * Globals.PresentationPro.ScalePct)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Keeps the three inner split containers above other controls after a resize. They are raised
    ''' in this order, so spltShapeEffects ends up on top.
    ''' </summary>
    Private Sub tabShapeStyles_SizeChanged(sender As Object, e As EventArgs) Handles tabShapeStyles.SizeChanged
        spltShapeFill.BringToFront()
        spltShapeOutline.BringToFront()
        spltShapeEffects.BringToFront()
    End Sub

    ''' <summary>
    ''' Keeps the wrapper's stored expanded height matched to the open splitter, minus a 25-unit
    ''' header. At scale 1 another 10 is removed: a 200-pixel splitter stores 165. At ScalePct 2,
    ''' 400 stores 350. This is skipped during first opening and while Panel2 is collapsed, and any
    ''' error is ignored.
    ''' </summary>
    Private Sub spltShapeStyles_SizeChanged(sender As Object, e As EventArgs) Handles spltShapeStyles.SizeChanged
        If spltShapeStyles.Panel2Collapsed = False And firstTimeOpening = False Then
            Try
                shapeStylesSplitContainer.Panel2ExpandedHeight = spltShapeStyles.Height - (25 * Globals.PresentationPro.ScalePct)
                If Globals.PresentationPro.ScalePct = 1 Then
                    shapeStylesSplitContainer.Panel2ExpandedHeight -= 10 * Globals.PresentationPro.ScalePct
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The extra Gantt text box and its field picker are usable only while this box is ticked.
    ''' </summary>
    Private Sub chkAddAdditionalTextGantt_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddAdditionalTextGantt.CheckedChanged
        If chkAddAdditionalTextGantt.Checked Then
            txtGanttAdditionalText.Enabled = True
            cboMSPGanttTextField.Enabled = True
        Else
            txtGanttAdditionalText.Enabled = False
            cboMSPGanttTextField.Enabled = False
        End If
    End Sub

    Private Sub cboTaskShapeStyle_TextChanged(sender As Object, e As EventArgs) Handles cboTaskShapeStyle.TextChanged
        'THIS PRIMARILY CHANGES IF THERE IS AN "ADD" OPTION existing if the "w/bar" layout is not selected.
        If InStr(cboTaskShapeStyle.Text.ToLower, "w/bar") <> 0 Then
            ' taskShapeStyle holds the previously selected style. The left and right colour rows
            ' are added only when moving from a non-bar style to a bar style, so switching between
            ' two bar styles does not grow the panel again.
            If InStr(taskShapeStyle.ToLower, "w/bar") = 0 Then
                lblLeftShapeColor.Visible = True
                lblLeftShapeFillColor.Visible = True
                btnSelectLeftShapeColor.Visible = True
                lblRightShapeColor.Visible = True
                lblRightShapeFillColor.Visible = True
                btnSelectRightShapeColor.Visible = True

                ' The 60-unit growth is passed up through the fill panel, the tab control and,
                ' unless the legend panel is collapsed by following the legend, the styles
                ' container. When the fill panel is collapsed, only its stored expanded height
                ' grows.
                If spltShapeFill.Panel2Collapsed = False Then
                    shapeFillSplitContainer.AddPanel2Height(60 * Globals.PresentationPro.ScalePct)
                    tabShapeStyles.Height += 60 * Globals.PresentationPro.ScalePct
                    If chkFollowLegend.Checked = False Then
                        If spltShapeStyles.Panel2Collapsed = True Then
                            shapeStylesSplitContainer.Panel2ExpandedHeight += 60 * Globals.PresentationPro.ScalePct
                        Else
                            shapeStylesSplitContainer.AddPanel2Height(60 * Globals.PresentationPro.ScalePct)
                        End If
                    End If
                Else
                    shapeFillSplitContainer.Panel2ExpandedHeight += 60 * Globals.PresentationPro.ScalePct
                End If
            End If
        ElseIf InStr(taskShapeStyle.ToLower, "w/bar") <> 0 Or (taskShapeStyle = "" And firstTimeOpening = True) Then
            lblLeftShapeColor.Visible = False
            lblLeftShapeFillColor.Visible = False
            btnSelectLeftShapeColor.Visible = False
            lblRightShapeColor.Visible = False
            lblRightShapeFillColor.Visible = False
            btnSelectRightShapeColor.Visible = False

            If spltShapeFill.Panel2Collapsed = False Then
                shapeFillSplitContainer.AddPanel2Height(-60 * Globals.PresentationPro.ScalePct)
                tabShapeStyles.Height -= 60 * Globals.PresentationPro.ScalePct
                shapeStylesSplitContainer.AddPanel2Height(-60 * Globals.PresentationPro.ScalePct)
            Else
                shapeFillSplitContainer.Panel2ExpandedHeight -= 60 * Globals.PresentationPro.ScalePct
            End If
        End If
        ' Saves the new style as the previous one for the next change, then checks the typed text
        ' against the list.
        taskShapeStyle = cboTaskShapeStyle.Text
        InputValidation.CheckComboBoxIsValidOption(cboTaskShapeStyle, True)
    End Sub

    ''' <summary>
    ''' Builds the task from the panel. One ShapeStyles object is made first and shared by the shape
    ''' builders and the legend. Nothing on the slide changes unless InputIsOkay passes.
    ''' </summary>
    Private Sub btnMake_Click(sender As Object, e As EventArgs) Handles btnMake.Click
        Dim newShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim newRefTextShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim newRefTextShapeTFall As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim shapeStyles As ShapeStyles = CreateShapeStylesObject("")

        'First, check entries/validate
        If InputIsOkay() = True Then

            ' Opens a new PowerPoint undo entry so the shape and its extras can be undone as one
            ' step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            ' Chooses between four builders: new or existing task (_existingTask), and manual or
            ' Project-linked entry. A Nothing result skips everything after it.
            If _existingTask Is Nothing Then
                If radManuallyEntry.Checked = True Then
                    newShape = ReturnNewManualTaskShape(shapeStyles)
                Else
                    newShape = ReturnNewMSPLinkedTaskShape(shapeStyles)
                End If
            Else
                If radManuallyEntry.Checked = True Then
                    newShape = ReturnManuallyEditedExistingTask(shapeStyles)
                Else
                    newShape = ReturnMSPLinkedEditedExistingTask(shapeStyles)
                End If
            End If

            If newShape IsNot Nothing Then


                ' Adds date labels at the ticked start and finish positions, using the chosen
                ' display format.
                Task.AddTaskDates(newShape, chkStartDateLeft.Checked, chkFinishDateLeft.Checked, chkStartDateRight.Checked, chkFinishDateRight.Checked, cboDisplayDateFormat.Text)

                If radDisplayGantt.Checked Then
                    Dim ganttFormatter As GanttFormatter = CreateGanttFormatterObject()
                    ganttFormatter.SetGanttShape(newShape)
                End If

                With advOps

                    ' Progress bars are made only when neither the primary nor the secondary type
                    ' is "milestone". Otherwise the user gets a message. For linked tasks, the
                    ' percent-complete field is appended to the bar's AlternativeText as ",MSP
                    ' %F:" followed by the field name.
                    If .HasProgressBar Then
                        If Task.GetTaskShapePrimaryType(newShape).ToLower <> "milestone" And Task.GetTaskShapeSecondaryType(newShape).ToLower <> "milestone" Then
                            .ProgBar.CreateProgressBarShape(newShape)

                            If radLinkToMSP.Checked Then
                                ProgressBar.GetTaskProgressBarShape(newShape).AlternativeText &= ",MSP %F:" & advOps.MSPPctCompleteField
                            End If

                        Else
                            MsgBox("Progress bars cannot be added to milestones.", MsgBoxStyle.Information, "Presentation Professional")
                        End If
                    End If

                    ' Task reference shapes (baseline, other) and milestone reference shapes
                    ' (baseline, deadline, other) use separate option flags. The milestone test
                    ' here matches either type field.
                    If Task.GetTaskShapePrimaryType(newShape).ToLower <> "milestone" And Task.GetTaskShapeSecondaryType(newShape).ToLower <> "milestone" Then
                        If .HasBaselineRefTask Then
                            CreateReferenceShape(newShape, TaskReferenceType.Baseline)
                        End If
                        If .HasOtherRefTask Then
                            CreateReferenceShape(newShape, TaskReferenceType.Other)
                        End If
                    End If


                    If Task.GetTaskShapePrimaryType(newShape).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(newShape).ToLower = "milestone" Then

                        If .HasBaselineRefMilestone Then
                            CreateReferenceShape(newShape, TaskReferenceType.Baseline)
                        End If
                        If .HasDeadlineRefMilestone Then
                            CreateReferenceShape(newShape, TaskReferenceType.Deadline)
                        End If
                        If .HasOtherRefMilestone Then
                            CreateReferenceShape(newShape, TaskReferenceType.Other)
                        End If

                    End If

                End With

                TextTools.SetTextAlignment(cboTextAlignment.Text, newShape)
                If newRefTextShape IsNot Nothing Then
                    TextTools.SetTextAlignment(advOps.OtherRefTaskTextAlignment, newRefTextShape)
                End If

                If newRefTextShapeTFall IsNot Nothing Then
                    TextTools.SetTextAlignment(advOps.OtherRefMSTextAlignment, newRefTextShapeTFall)
                End If

                ' Only the primary type is checked here. The bar exists only if creation above
                ' ran, which required both types to be non-milestone.
                If advOps.HasProgressBar = True And Task.GetTaskShapePrimaryType(newShape).ToLower <> "milestone" Then
                    TextTools.SetTextAlignment(advOps.PctCompleteTextAlignment, ProgressBar.GetTaskProgressBarShape(newShape))
                End If

                ' Brings the status line forward on the active slide so it stays above the new
                ' shape.
                StatusLine.BringStatusLineFoward(GetActivePpt(), GetActiveSlideID())

                ' After a legend is added, ticking chkFollowLegend raises its CheckedChanged
                ' handler, which collapses the style panel to the follow-legend layout.
                If chkAddLegend.Checked = True Then
                    Legend.AddLegend(Task.GetTaskShapePrimaryType(newShape), cboTaskShapeStyle.Text, shapeStyles)
                    chkFollowLegend.Checked = True
                End If

            End If
        End If
    End Sub

#End Region

End Class
