' Loads this task panel's controls and fills them from saved defaults, from an existing task shape
' being edited, or from the lowest task of the chosen type on the active slide. The Load handler
' builds the collapsible section wrappers and seeds the date pickers and combo boxes once.
' LoadTaskTools runs on each opening: it picks add or edit mode, applies stored defaults only the
' first time, and then reads either the existing shape or the lowest task of the chosen type. It
' then fits the date pickers and the top-margin limit to any timeline on the slide. Reference
' shapes and any progress bar found on an edited task are copied into the shared advOps object.
Option Explicit On
Imports PPT = Microsoft.Office.Interop.PowerPoint

Partial Public Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs once, when the control first loads; LoadTaskTools is the entry point on each later
    ''' opening.
    ''' </summary>
    Private Sub TaskToolsUC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim g As Graphics
        ' The screen DPI is read from a temporary Graphics object and stored as a scale factor
        ' against the 96 DPI baseline, so 144 DPI gives 1.5. The Graphics object is disposed
        ' straight away because it was only needed for the read.
        g = Me.CreateGraphics
        Globals.PresentationPro.ScalePct = g.DpiX / 96
        g.Dispose()

        ' Each section is brought to the front in top-to-bottom order, with the main button last,
        ' so the stacked controls keep a fixed z-order.
        spltBasics.BringToFront()
        spltDisplayType.BringToFront()
        spltMarginAndHeight.BringToFront()
        spltDateOptions.BringToFront()
        spltAdvancedOptions.BringToFront()
        spltShapeStyles.BringToFront()
        spltShapeFill.BringToFront()
        spltShapeOutline.BringToFront()
        spltShapeEffects.BringToFront()
        btnMake.BringToFront()

        ' Each section is wrapped in a UCSplitContainer. The sections collapsed here start closed;
        ' the basics, fill and display sections start open, and display is closed further down.
        basicsSplitContainer = New UCSplitContainer(spltBasics)
        displaySplitContainer = New UCSplitContainer(spltDisplayType)
        marginAndHeightSplitContainer = New UCSplitContainer(spltMarginAndHeight)
        marginAndHeightSplitContainer.CollapsePanel2()
        datesSplitContainer = New UCSplitContainer(spltDateOptions)
        datesSplitContainer.CollapsePanel2()
        advOptionsSplitContainer = New UCSplitContainer(spltAdvancedOptions)
        advOptionsSplitContainer.CollapsePanel2()
        shapeFillSplitContainer = New UCSplitContainer(spltShapeFill)
        shapeOutlineSplitContainer = New UCSplitContainer(spltShapeOutline)
        shapeOutlineSplitContainer.CollapsePanel2()
        shapeEffectsSplitContainer = New UCSplitContainer(spltShapeEffects)
        shapeEffectsSplitContainer.CollapsePanel2()
        shapeStylesSplitContainer = New UCSplitContainer(spltShapeStyles)
        shapeStylesSplitContainer.CollapsePanel2()
        radManuallyEntry.Checked = True

        ' The finish is set before the start, one month after the current time, so the first range
        ' shown is one month long.
        dtFinish.Value = DateAdd(DateInterval.Month, 1, Now)
        dtStart.Value = Now
        dtStart.CustomFormat = "M/d/yy h:mm tt"
        dtFinish.CustomFormat = "M/d/yy h:mm tt"
        ComboBoxPopulator.PopulateOpenMSProjectFileNames(cboMSProjectFileNames)
        ComboBoxPopulator.PopulateMSPTaskTypeFields(cboMSPCodeField)
        ' Each MSP combo is filled before its default text is set, so the default can match one of
        ' the listed items.
        cboMSPCodeField.Text = Globals.PresentationPro.Defaults.MSPImportDefaults.FieldToCodeShapes
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboMSPNameField)
        cboMSPNameField.Text = Globals.PresentationPro.Defaults.MSPImportDefaults.TaskDisplayText
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboMSPGanttTextField)
        cboMSPGanttTextField.Text = "Duration"
        If Globals.PresentationPro.Defaults.TaskDefaults.DisplayGantt Then radDisplayGantt.Checked = True Else radWaterfall.Checked = True
        ' The display section is collapsed only after the Gantt or waterfall choice is made from
        ' the defaults.
        displaySplitContainer.CollapsePanel2()
        ' The stored defaults are measured in inches, matching the control values that other
        ' methods set from points divided by 72.
        numUpDownTopMargin.Value = CDec(Globals.PresentationPro.Defaults.TaskDefaults.TopMargin)
        numUpDownHeight.Value = CDec(Globals.PresentationPro.Defaults.TaskDefaults.TaskHeight)
        chkStartDateLeft.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayStartLeft
        chkStartDateRight.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayStartRight
        chkFinishDateLeft.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayFinishLeft
        chkFinishDateRight.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayFinishRight
        ComboBoxPopulator.PopulateDateFormatShort(cboDisplayDateFormat)
        cboDisplayDateFormat.Text = "M/d"

        ComboBoxPopulator.PopulateCBTextAlignment(cboTextAlignment)
        cboTextAlignment.Text = Globals.PresentationPro.Defaults.TaskDefaults.TextAlignment

        ' The first listed shape style is taken, so the style list must already hold at least one
        ' item at this point.
        cboTaskShapeStyle.Text = CStr(cboTaskShapeStyle.Items(0))

        ComboBoxPopulator.PopulateCBFontSize(cboFontSize)
        cboFontSize.Text = CStr(Globals.PresentationPro.Defaults("Task").FontSize)

        ' advOps holds the advanced options shared by the loaders below; it must exist before
        ' LoadTaskToolsDefaults or the edit path write to it.
        advOps = New AdvancedTaskOptions
        MoveMainButton()

    End Sub

    ''' <summary>
    ''' Call to start loading the task tools and set them in the proper state. If an optional PPT shape is provided, sets the tools to EDIT that shape. Otherwise sets the tools up to add a new task.
    ''' </summary>
    Public Sub LoadTaskTools(Optional ByVal ExistingTaskShp As PPT.Shape = Nothing)
        ' A passed shape switches the tools to edit mode and is kept in _existingTask for the
        ' later steps.
        If ExistingTaskShp Is Nothing = False Then
            _existingTask = ExistingTaskShp
            btnMake.Text = "Edit Task"
        Else
            ' With no shape passed, a shape kept from an earlier edit is replaced by Nothing, so
            ' the tools return to add mode.
            If _existingTask Is Nothing = False Then
                _existingTask = ExistingTaskShp
            End If
            btnMake.Text = "Make New Task"
        End If

        ComboBoxPopulator.PopulateCBTaskType(cboTaskType)
        ComboBoxPopulator.PopulateOpenMSProjectFileNames(cboMSProjectFileNames)
        ' The active project's file name is preselected; an empty result shows a prompt to browse
        ' instead.
        cboMSProjectFileNames.Text = MSPUtilities.GetActiveProjectFileName()
        If cboMSProjectFileNames.Text = "" Then cboMSProjectFileNames.Text = "Please browse for a project..."

        ' Shape style options and stored defaults are applied only on the first opening; later
        ' openings keep what the user last set.
        If firstTimeOpening Then
            PopulateShapeStyleOptions(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
            LoadTaskToolsDefaults()
        End If

        ' In add mode the controls copy the lowest task of the selected type. In edit mode they
        ' are read back from the shape being edited.
        If _existingTask Is Nothing Then
            FormatTaskToolsToLastTask()
        Else
            PopulateFieldsBasedOn_existingTask()
        End If

        ChangeStylesPanelIfLegendIsOnPage()

        ' Timeline formatting runs after the task fields are set, so in edit mode it can put the
        ' edited task's own dates into the pickers.
        FormatTaskToolsToTimeline()

        ' Slide height in points is divided by 72 to give inches, so a 540-point slide allows up
        ' to 7.5. This runs after FormatTaskToolsToTimeline, so this whole-slide bound replaces
        ' the timeline-based one. Like any NumericUpDown, the control pulls its value down if it
        ' is above the new maximum.
        numUpDownTopMargin.Maximum = CDec(Math.Round((PPTUtilities.GetActivePpt.PageSetup.SlideHeight / 72), 2))

        firstTimeOpening = False
        MoveMainButton()

    End Sub

    ''' <summary>
    ''' Copies the stored task defaults into the Gantt line, display type, margin, height and
    ''' date-label controls, then lets advOps apply its own defaults for added shapes.
    ''' </summary>
    Private Sub LoadTaskToolsDefaults()
        cboGanttLineStyle.Text = Globals.PresentationPro.Defaults.TaskDefaults.GanttLineStyle
        ' The default line color is stored as a packed ARGB integer and turned back into a Color.
        lblGanttLineColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.TaskDefaults.GanttLineColorARGB)
        numGanttLineWidth.Value = CDec(Globals.PresentationPro.Defaults.TaskDefaults.GanttLineWidth)
        If Globals.PresentationPro.Defaults.TaskDefaults.DisplayGantt Then
            radDisplayGantt.Checked = True
        Else
            radWaterfall.Checked = True
        End If
        numUpDownTopMargin.Value = CDec(Globals.PresentationPro.Defaults.TaskDefaults.TopMargin)
        numUpDownHeight.Value = CDec(Globals.PresentationPro.Defaults.TaskDefaults.TaskHeight)
        chkStartDateLeft.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayStartLeft
        chkStartDateRight.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayStartRight
        chkFinishDateLeft.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayFinishLeft
        chkFinishDateRight.Checked = Globals.PresentationPro.Defaults.TaskDefaults.DisplayFinishRight
        advOps.SetAdditionalShapeDefaults()
    End Sub


    ''' <summary>
    ''' Rebuilds every control from the grouped task shape in _existingTask. This covers text, MSP
    ''' links, Gantt line, height, date labels, progress bar, reference shapes and style.
    ''' </summary>
    Private Sub PopulateFieldsBasedOn_existingTask()

        ' Most reads use the main shape inside the group. Reference sizes and style use the whole
        ' group.
        Dim mainShp As PPT.Shape = Task.GetGroupedTaskMainShape(_existingTask)
        Dim ganttTextBoxShp As PPT.Shape = Nothing
        Dim progressBarShp As PPT.Shape = Nothing
        Dim refTaskShps() As PPT.Shape = Nothing

        Dim objShapeStyles As ShapeStyles

        objShapeStyles = New ShapeStyles(_existingTask)

        ganttTextBoxShp = Task.GetGanttTaskTextBox(_existingTask)
        ' A waterfall task has no separate Gantt text box. Falling back to the main shape lets the
        ' date-label reads below work for both layouts.
        If ganttTextBoxShp Is Nothing Then ganttTextBoxShp = mainShp

        cboTaskType.Text = Task.GetTaskShapePrimaryType(mainShp)

        txtTaskText.Text = Task.GetTaskMainText(mainShp)
        Populate_existingTaskMSPFields()
        cboTextAlignment.Text = TextTools.GetShapeTextAlignment(_existingTask)
        If Task.TaskIsFormattedGantt(_existingTask) Then
            radDisplayGantt.Checked = True
            ' If the Gantt line style or color cannot be read, the exception is swallowed and the
            ' Gantt choice is kept without those values.
            Try
                cboGanttLineStyle.Text = GanttFormatter.GetGanttLineDashStyle(Task.GetTaskGanttLineShp(_existingTask))
                ColorUtilities.SetLabelColor(lblGanttLineColor, Task.GetTaskGanttLineShp(_existingTask).Line.ForeColor.RGB)
            Catch ex As Exception
                'do nothing for now
            End Try
        Else
            radWaterfall.Checked = True
        End If

        ' Height is converted from points to inches, so a 36-point shape gives 0.5.
        numUpDownHeight.Value = CDec(mainShp.Height / 72)

        ' Only the checkbox for the stored label is ticked. Any other box keeps its earlier state,
        ' and "no date left" clears both. An unrecognized value changes nothing.
        Select Case Task.GetTaskLeftDisplayDate(ganttTextBoxShp).ToLower
            Case "start date left"
                chkStartDateLeft.Checked = True
            Case "finish date left"
                chkFinishDateLeft.Checked = True
            Case "no date left"
                chkFinishDateLeft.Checked = False
                chkStartDateLeft.Checked = False
        End Select

        ' This follows the same rule for the right-hand label, where "no date right" clears both
        ' boxes.
        Select Case Task.GetTaskRightDisplayDate(ganttTextBoxShp).ToLower
            Case "finish date right"
                chkFinishDateRight.Checked = True
            Case "start date right"
                chkStartDateRight.Checked = True
            Case "no date right"
                chkStartDateRight.Checked = False
                chkFinishDateRight.Checked = False
        End Select

        cboDisplayDateFormat.Text = Task.GetTaskDisplayDateFormat(ganttTextBoxShp)

        ' The progress bar is looked up once to decide whether one exists.
        ' SetProgressBarAdvancedOptionsOnLoad looks it up again to read its color, position and
        ' alignment.
        progressBarShp = ProgressBar.GetTaskProgressBarShape(_existingTask)
        If progressBarShp Is Nothing Then
            advOps.HasProgressBar = False
        Else
            SetProgressBarAdvancedOptionsOnLoad(_existingTask)
            advOps.PctComplete = ProgressBar.GetProgressBarPctComplete(progressBarShp)
        End If

        ' The reference shapes are returned as an array; Nothing means the task has none, and the
        ' loop is skipped.
        refTaskShps = Task.GetTaskReferenceShapes(_existingTask)

        If refTaskShps Is Nothing = False Then
            Dim refLineShp As PPT.Shape
            For i As Integer = 0 To UBound(refTaskShps)
                Try
                    ' The connector is found by name, in the form "BRASATEC Task Shape,<task ID>,Reference
                    ' Connector,<ID of reference shape i>". A missing name throws and leaves
                    ' refLineShp as Nothing. This lookup sets the connector flag for this reference
                    ' milestone.
                    refLineShp = PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes("BRASATEC Task Shape," & Task.GetTaskShapeID(_existingTask) & ",Reference Connector," & refTaskShps(i).Id)
                Catch ex As Exception
                    ' A failed lookup counts as having no connector for this reference shape.
                    refLineShp = Nothing
                End Try
                ' The lowercased primary type picks which group of advOps fields is filled. Any
                ' type not listed here is ignored.
                Select Case Task.GetTaskShapePrimaryType(refTaskShps(i)).ToLower
                    Case "baseline reference task"
                        advOps.HasBaselineRefTask = True
                        advOps.BaselineRefTaskShapeStyle = Task.GetTaskShapeStyle(refTaskShps(i))
                        ' Relative size is the reference shape's height as a percentage of the
                        ' whole task group's height. An 18-point reference on a 36-point group
                        ' gives 50. CInt rounds half values to the nearest even number.
                        advOps.BaselineRefTaskRelativeSizePercentage = CInt(refTaskShps(i).Height / _existingTask.Height * 100)
                        advOps.BaselineRefTaskShapeColorRGB = refTaskShps(i).Fill.ForeColor.RGB
                        advOps.BaselineRefTaskText = refTaskShps(i).TextFrame.TextRange.Text
                        advOps.BaselineRefTaskTextAlignment = TextTools.GetShapeTextAlignment(refTaskShps(i))
                    Case "other reference task"
                        advOps.HasOtherRefTask = True
                        advOps.OtherRefTaskShapeStyle = Task.GetTaskShapeStyle(refTaskShps(i))
                        ' Only the "other" reference types store which MSP date fields drive them.
                        advOps.OtherRefTaskStartField = Task.GetRefTaskShapeMSPStartField(refTaskShps(i))
                        advOps.OtherRefTaskFinishField = Task.GetRefTaskShapeMSPFinishField(refTaskShps(i))
                        advOps.OtherRefTaskRelativeSizePercentage = CInt(refTaskShps(i).Height / _existingTask.Height * 100)
                        advOps.OtherRefTaskShapeColorRGB = refTaskShps(i).Fill.ForeColor.RGB
                        advOps.OtherRefTaskText = refTaskShps(i).TextFrame.TextRange.Text
                        advOps.OtherRefTaskTextAlignment = TextTools.GetShapeTextAlignment(refTaskShps(i))
                    Case "baseline reference milestone"
                        advOps.HasBaselineRefMilestone = True
                        advOps.BaselineRefMSShapeStyle = Task.GetTaskShapeStyle(refTaskShps(i))
                        advOps.BaselineRefMSRelativeSizePercentage = CInt(refTaskShps(i).Height / _existingTask.Height * 100)
                        advOps.BaselineRefMSShapeColorRGB = refTaskShps(i).Fill.ForeColor.RGB
                        advOps.BaselineRefMSText = refTaskShps(i).TextFrame.TextRange.Text
                        advOps.BaselineRefMSTextAlignment = TextTools.GetShapeTextAlignment(refTaskShps(i))
                        ' Only milestone references record a connector flag, taken from the lookup
                        ' made at the top of this pass.
                        If refLineShp Is Nothing = False Then
                            advOps.HasBaselineRefMSConnector = True
                        Else
                            advOps.HasBaselineRefMSConnector = False
                        End If

                    Case "deadline reference milestone"
                        advOps.HasDeadlineRefMilestone = True
                        advOps.DeadlineRefMSShapeStyle = Task.GetTaskShapeStyle(refTaskShps(i))
                        advOps.DeadlineRefMSRelativeSizePercentage = CInt(refTaskShps(i).Height / _existingTask.Height * 100)
                        advOps.DeadlineRefMSShapeColorRGB = refTaskShps(i).Fill.ForeColor.RGB
                        advOps.DeadlineRefMSText = refTaskShps(i).TextFrame.TextRange.Text
                        advOps.DeadlineRefMSTextAlignment = TextTools.GetShapeTextAlignment(refTaskShps(i))
                        If refLineShp Is Nothing = False Then
                            advOps.HasDeadlineRefMSConnector = True
                        Else
                            advOps.HasDeadlineRefMSConnector = False
                        End If

                    Case "other reference milestone"
                        advOps.HasOtherRefMilestone = True
                        advOps.OtherRefMSShapeStyle = Task.GetTaskShapeStyle(refTaskShps(i))
                        advOps.OtherRefMSDateField = Task.GetRefMSShapeMSPDateField(refTaskShps(i))
                        advOps.OtherRefMSRelativeSizePercentage = CInt(refTaskShps(i).Height / _existingTask.Height * 100)
                        advOps.OtherRefMSShapeColorRGB = refTaskShps(i).Fill.ForeColor.RGB
                        advOps.OtherRefMSText = refTaskShps(i).TextFrame.TextRange.Text

                        advOps.OtherRefMSTextAlignment = TextTools.GetShapeTextAlignment(refTaskShps(i))
                        If refLineShp Is Nothing = False Then
                            advOps.HasOtherRefMSConnector = True
                        Else
                            advOps.HasOtherRefMSConnector = False
                        End If

                End Select
            Next
        End If

        ' The style panel is read from the ShapeStyles object built from the whole group at the
        ' start of this method.
        With objShapeStyles
            cboTaskShapeStyle.Text = .ShapeStyle
            If .HasGradient Then
                radGradientFill.Checked = True
            Else
                radSolidFill.Checked = True
            End If
            ColorUtilities.SetLabelColor(lblFillColor, .FillColorRGB)
            ColorUtilities.SetLabelColor(lblLeftShapeFillColor, .LeftShapeFillColorRGB)
            ColorUtilities.SetLabelColor(lblRightShapeFillColor, .RightShapeFillColorRGB)

            If .HasOutline Then
                radIncludeOutline.Checked = True
            Else
                radNoOutline.Checked = True
            End If
            ColorUtilities.SetLabelColor(lblOutlineColor, .OutlineColorRGB)
            ' The outline weight is stored as is, not converted to inches.
            numUpDownOutlineWidth.Value = CDec(.ShapeOutlineWeight)
            chkAddTopBevel.Checked = .TopBevel
            chkAddshadow.Checked = .Shadow
            ColorUtilities.SetLabelColor(lblFontColor, .FontColorRGB)
            cboFontSize.Text = CStr(.FontSize)
            chkBold.Checked = .FontBold
            chkItalic.Checked = .FontItalic
            chkUnderline.Checked = .FontUnderline
        End With

    End Sub

    ''' <summary>
    ''' Restores the MSP link and code field from the task shape. Linked UIDs are joined with
    ''' commas, so {12, 40} becomes "12,40", and the MSP link option is then selected. The code
    ''' field is set even when no UIDs are stored.
    ''' </summary>
    Private Sub Populate_existingTaskMSPFields()
        Dim MSP_UIDs() As Integer, MSPCodeFormula As String
        MSP_UIDs = Task.GetTaskShapeMSPReferenceUIDs(_existingTask)
        MSPCodeFormula = Task.GetTaskShapeMSPCodeField(_existingTask)
        If MSP_UIDs Is Nothing = False Then
            txtMSPLinkUIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(MSP_UIDs), ",")
            radLinkToMSP.Checked = True
        End If
        cboMSPCodeField.Text = MSPCodeFormula
    End Sub

    ''' <summary>
    ''' Does nothing unless the active slide has a timeline. When one exists, it sets the pickers'
    ''' dates and formats, the top-margin limit and the date-format list from that timeline.
    ''' </summary>
    Private Sub FormatTaskToolsToTimeline()
        Dim existingTimeline As Timeline = Nothing

        existingTimeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        If existingTimeline Is Nothing = False Then

            ' A new task starts at the timeline start and ends one of the timeline's smallest
            ' intervals later. With a monthly interval, a start of the 1st of a month ends on the
            ' 1st of the next. An edited task keeps its own stored dates.
            If _existingTask Is Nothing Then
                dtStart.Value = existingTimeline.Start
                dtFinish.Value = DateAdd(existingTimeline.SmallestDateInterval, 1, dtStart.Value)
            Else
                dtStart.Value = Task.GetTaskShapeStart(_existingTask)
                dtFinish.Value = Task.GetTaskShapeFinish(_existingTask)
            End If


            ' Only hourly and daily formats show times in the pickers; every other format shows
            ' the date alone.
            Select Case LCase(existingTimeline.TimelineFormat)
                Case "daily & hourly", "hourly", "monthly & daily", "daily"
                    dtStart.CustomFormat = "M/d/yy h:mm tt"
                    dtFinish.CustomFormat = "M/d/yy h:mm tt"
                Case Else
                    dtStart.CustomFormat = "M/d/yy"
                    dtFinish.CustomFormat = "M/d/yy"
            End Select

            ' The limit is the space below the timescale, in inches, rounded to one place. A
            ' 540-point slide with the timescale ending at 180 points gives 5.0.
            numUpDownTopMargin.Maximum = CDec(Math.Round(((PPTUtilities.GetActivePpt.PageSetup.SlideHeight - existingTimeline.TimescaleShapesBottomLocation) / 72), 1))

            PopulateDateFormatCombobox(existingTimeline.TimelineFormat)
        End If

    End Sub

    ''' <summary>
    ''' Copies the appearance of the lowest task of the currently selected type, so a new task
    ''' matches it. If the slide has no such task, nothing changes.
    ''' </summary>
    Private Sub FormatTaskToolsToLastTask()

        Dim shp As PPT.Shape
        Dim foundGanttPart As Boolean = False
        Dim lowestTaskOfSelectedType As PPT.Shape = Task.GetLowestTask(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, cboTaskType.Text)

        If lowestTaskOfSelectedType Is Nothing = False Then
            ' Every part of a task on the slide carries the same task-shape name prefix and the
            ' group's ID. Parts are matched on that ID, and any matched part with "gantt" in its
            ' name marks the task as a Gantt task.
            For Each shp In PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes
                If shp.Name.ToLower.Contains("brasatec task shape") Then
                    If Task.GetTaskShapeID(shp) = lowestTaskOfSelectedType.Id Then
                        If shp.Name.ToLower.Contains("gantt") Then
                            foundGanttPart = True
                            radDisplayGantt.Checked = True
                            ' Only the part named as the Gantt line supplies the line style and
                            ' color.
                            If shp.Name.ToLower.Contains("gantt line") Then
                                cboGanttLineStyle.Text = GanttFormatter.GetGanttLineDashStyle(shp)
                                ColorUtilities.SetLabelColor(lblGanttLineColor, shp.Line.ForeColor.RGB)
                            End If
                        End If
                    End If
                End If
            Next
            If foundGanttPart = False Then
                radWaterfall.Checked = True
            End If
            ' Height is converted from points to inches and rounded to two places, so 27 points
            ' gives 0.38.
            numUpDownHeight.Value = CDec(Math.Round((lowestTaskOfSelectedType.Height / 72), 2))
            cboTaskShapeStyle.Text = Task.GetTaskShapeStyle(lowestTaskOfSelectedType)
            Try
                ' If reading the gradient stops throws, solid fill is chosen. A count of 0 also
                ' chooses solid fill.
                If Task.GetGroupedTaskMainShape(lowestTaskOfSelectedType).Fill.GradientStops.Count > 0 Then
                    radGradientFill.Checked = True
                Else
                    radSolidFill.Checked = True
                End If
            Catch ex As Exception
                radSolidFill.Checked = True
            End Try

            ' Styles with a bar, and chevron shapes, are groups whose items 1 to 3 give the main,
            ' left and right fill colors. In gradient mode, gradient stop 2 gives each color.
            If Task.GetTaskShapeStyle(lowestTaskOfSelectedType).ToLower.Contains("w/bar") Or lowestTaskOfSelectedType.Name.ToLower.Contains("chevron") Then
                Try
                    If radGradientFill.Checked = True Then
                        ColorUtilities.SetLabelColor(lblFillColor, lowestTaskOfSelectedType.GroupItems(1).Fill.GradientStops(2).Color.RGB)
                        ColorUtilities.SetLabelColor(lblLeftShapeFillColor, lowestTaskOfSelectedType.GroupItems(2).Fill.GradientStops(2).Color.RGB)
                        ColorUtilities.SetLabelColor(lblRightShapeFillColor, lowestTaskOfSelectedType.GroupItems(3).Fill.GradientStops(2).Color.RGB)
                    Else
                        ColorUtilities.SetLabelColor(lblFillColor, lowestTaskOfSelectedType.GroupItems(1).Fill.ForeColor.RGB)
                        ColorUtilities.SetLabelColor(lblLeftShapeFillColor, lowestTaskOfSelectedType.GroupItems(2).Fill.ForeColor.RGB)
                        ColorUtilities.SetLabelColor(lblRightShapeFillColor, lowestTaskOfSelectedType.GroupItems(3).Fill.ForeColor.RGB)
                    End If
                Catch ex As Exception
                    lblFillColor.BackColor = Color.DodgerBlue
                    lblLeftShapeFillColor.BackColor = Color.WhiteSmoke
                    lblRightShapeFillColor.BackColor = Color.WhiteSmoke
                End Try
            Else
                ' A plain task is a single shape, so only the main fill color is read, again from
                ' stop 2 in gradient mode.
                If radGradientFill.Checked = True Then
                    ColorUtilities.SetLabelColor(lblFillColor, lowestTaskOfSelectedType.Fill.GradientStops(2).Color.RGB)
                Else
                    ColorUtilities.SetLabelColor(lblFillColor, lowestTaskOfSelectedType.Fill.ForeColor.RGB)
                End If
            End If

            ' Outline color is copied only when the outline is visible; otherwise the outline
            ' color label keeps its earlier value.
            If lowestTaskOfSelectedType.Line.Visible Then
                radIncludeOutline.Checked = True
                ColorUtilities.SetLabelColor(lblOutlineColor, lowestTaskOfSelectedType.Line.ForeColor.RGB)
            Else
                radNoOutline.Checked = True
            End If

            If lowestTaskOfSelectedType.ThreeD.Visible Then
                chkAddTopBevel.Checked = True
            Else
                chkAddTopBevel.Checked = False
            End If

            If lowestTaskOfSelectedType.Shadow.Visible Then
                chkAddshadow.Checked = True
            Else
                chkAddshadow.Checked = False
            End If

            ' Font color, size and style come from the task's whole text range.
            ColorUtilities.SetLabelColor(lblFontColor, lowestTaskOfSelectedType.TextFrame.TextRange.Font.Color.RGB)
            cboFontSize.Text = CStr(lowestTaskOfSelectedType.TextFrame.TextRange.Font.Size)

            If lowestTaskOfSelectedType.TextFrame.TextRange.Font.Bold Then
                chkBold.Checked = True
            Else
                chkBold.Checked = False
            End If

            If lowestTaskOfSelectedType.TextFrame.TextRange.Font.Italic Then
                chkItalic.Checked = True
            Else
                chkItalic.Checked = False
            End If


            If lowestTaskOfSelectedType.TextFrame.TextRange.Font.Underline Then
                chkUnderline.Checked = True
            Else
                chkUnderline.Checked = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills the progress-bar settings in advOps from the bar on the given task, or picks starting
    ''' values when there is none. It then sets automatic percent calculation from whether the slide
    ''' has a status line.
    ''' </summary>
    Private Sub SetProgressBarAdvancedOptionsOnLoad(shp As PPT.Shape)
        Dim pctCompleteShp As PPT.Shape = ProgressBar.GetTaskProgressBarShape(shp)
        If pctCompleteShp Is Nothing = False Then
            advOps.HasProgressBar = True
            advOps.ProgressBarRGB = pctCompleteShp.Fill.ForeColor.RGB
            ' A bar whose top is below the task's top counts as placed in the middle; otherwise it
            ' counts as on top.
            If pctCompleteShp.Top > shp.Top Then
                advOps.ProgressBarPosition = "middle of the task"
            Else
                advOps.ProgressBarPosition = "top of the task"
            End If

            ' Only the five known alignments are copied, so any other value leaves the previous
            ' setting in advOps.
            Select Case TextTools.GetShapeTextAlignment(pctCompleteShp).ToLower
                Case "left"
                    advOps.PctCompleteTextAlignment = "left"
                Case "right"
                    advOps.PctCompleteTextAlignment = "right"
                Case "top"
                    advOps.PctCompleteTextAlignment = "top"
                Case "bottom"
                    advOps.PctCompleteTextAlignment = "bottom"
                Case "center"
                    advOps.PctCompleteTextAlignment = "center"
            End Select
            ' The bar's RGB color is changed to ARGB and used with the position and alignment just
            ' read to register a ProgressBar object on advOps.
            advOps.AddProgressBar(New ProgressBar(ColorUtilities.RGBtoARGB(advOps.ProgressBarRGB), 50, advOps.ProgressBarPosition, advOps.PctCompleteTextAlignment))

        Else
            advOps.HasProgressBar = False
            ' Without a bar, the percent text takes the side opposite the task text, so left
            ' becomes right and top becomes bottom. Center, and any other value, map to center.
            Select Case cboTextAlignment.Text
                Case "left"
                    advOps.PctCompleteTextAlignment = "right"
                Case "right"
                    advOps.PctCompleteTextAlignment = "left"
                Case "top"
                    advOps.PctCompleteTextAlignment = "bottom"
                Case "bottom"
                    advOps.PctCompleteTextAlignment = "top"
                Case "center"
                    advOps.PctCompleteTextAlignment = "center"
                Case Else
                    advOps.PctCompleteTextAlignment = "center"
            End Select

            ' Styles with a bar start their progress bar at the top of the task; all other styles
            ' start it in the middle.
            If cboTaskShapeStyle.Text.ToLower.Contains("w/bar") Then
                advOps.ProgressBarPosition = "top of the task"
            Else
                advOps.ProgressBarPosition = "middle of the task"
            End If

        End If

        ' A status line on the slide turns on automatic percent calculation. The flag is also set
        ' on the progress bar object, but only when one was added above.
        If StatusLine.GetStatusLineShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Is Nothing = False Then
            advOps.AutoCalcPctCpt = True
            If advOps.ProgBar Is Nothing = False Then
                advOps.ProgBar.AutoCalcPct = True
            End If
        Else
            advOps.AutoCalcPctCpt = False
            If advOps.ProgBar Is Nothing = False Then
                advOps.ProgBar.AutoCalcPct = False
            End If
        End If

    End Sub

End Class
