' Drives the timeline panel. On load it scales the layout to the screen DPI, fills the combo boxes
' from the timeline defaults and wraps each section's split container. LoadTimelineTools then
' refreshes the panel for the active slide, preferring values read from a timeline already on it.
' The make button validates and snaps the dates, rebuilds the timeline from the control values,
' then restacks swimlanes, increment shapes and the status line, and adds or hides the legend. The
' layout code shares ScalePct and the firstTimeOpening flag, moves controls in steps of 30 scaled
' pixels and repositions the main button after each change.
Imports FentaLin
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class TimelineToolsUC
    ''' <summary>
    ''' Each field wraps one designer SplitContainer so that its second panel can be collapsed and
    ''' expanded. The wrappers are built once in the Load handler, so they are Nothing until the
    ''' control has loaded.
    ''' </summary>
    Private basicsSplitContainer As UCSplitContainer
    Private incFormattingSplitContainer As UCSplitContainer
    Private marginAndHeightSplitContainer As UCSplitContainer
    Private vertGridSplitContainer As UCSplitContainer
    Private shapeStylesSplitContainer As UCSplitContainer
    Private shapeFillSplitContainer As UCSplitContainer
    Private shapeOutlineSplitContainer As UCSplitContainer
    Private shapeEffectsSplitContainer As UCSplitContainer
    ''' <summary>
    ''' Stays True until the first LoadTimelineTools call finishes. Defaults are loaded only while
    ''' it is True, the one-time panel shrink in ChangeStylesPanelIfLegendIsOnPage depends on it,
    ''' and spltShapeStyles_SizeChanged ignores resizes while it is set.
    ''' </summary>
    Private firstTimeOpening As Boolean = True
    ''' <summary>
    ''' Upper limit on the count returned by GetTimelineIncrementNumber, which is the number of
    ''' increments plus one. TimelineInputIsOkay refuses to build anything above it.
    ''' </summary>
    Private Const MAX_INCREMENTS As Integer = 200
    ''' <summary>
    ''' Stores the DPI ratio in ScalePct before any layout work, because every offset below is
    ''' multiplied by it. For example, DpiX 144 gives 144 / 96 = 1.5, so a 30-pixel step becomes 45.
    ''' </summary>
    Private Sub TimelineToolsUC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Set the scale
        Dim gfx As Graphics = Me.CreateGraphics()
        Globals.PresentationPro.ScalePct = gfx.DpiX / 96
        gfx.Dispose()

        'POPULATE FORM VALUES
        ComboBoxPopulator.PopulateCBTimelineFormat(cboTimelineFormat)
        ComboBoxPopulator.PopulateCBQuarterFormat(cboQuarterFormat)
        cboQuarterFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.QuarterFormat
        ComboBoxPopulator.PopulateCBMonthFormat(cboMonthFormat)
        cboMonthFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.MonthFormat
        ComboBoxPopulator.PopulateCBDayFormat(cboDayFormat)
        cboDayFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.DayFormat
        ComboBoxPopulator.PopulateCBHourFormat(cboHourFormat)
        cboHourFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.HourFormat
        ComboBoxPopulator.PopulateCBMargin(cboLeft)
        cboLeft.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.LeftMargin)
        ComboBoxPopulator.PopulateCBMargin(cboRight)
        cboRight.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.RightMargin)
        ComboBoxPopulator.PopulateCBMargin(cboTop)
        cboTop.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.TopMargin)
        ComboBoxPopulator.PopulateCBMargin(cboIncrementHeight)
        cboIncrementHeight.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.IncrementHeight)
        ComboBoxPopulator.PopulateCBFontSize(cboFontSize)
        cboFontSize.Text = CStr(Globals.PresentationPro.Defaults("Timeline").FontSize)
        chkYearLabels.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.AddYearLabels
        chkContrastingShades.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.ContrastingShades
        chkAddVerticalGrid.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.AddVerticalGrid
        lblGridLineColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.TimelineDefaults.GridColorARGB)
        cboTimelineFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat
        ' The finish is set before the start, so each picker's ValueChanged handler runs once with
        ' the current format. The default span is ten months from now.
        dtFinish.Value = DateAdd(DateInterval.Month, 10, Now)
        dtStart.Value = Now

        'Create split container objects
        basicsSplitContainer = New UCSplitContainer(spltBasics)
        incFormattingSplitContainer = New UCSplitContainer(spltIncrementFormatting)
        incFormattingSplitContainer.CollapsePanel2()
        marginAndHeightSplitContainer = New UCSplitContainer(spltMarginsAndHeight)
        marginAndHeightSplitContainer.CollapsePanel2()
        vertGridSplitContainer = New UCSplitContainer(spltVerticalGrid)
        vertGridSplitContainer.CollapsePanel2()
        shapeFillSplitContainer = New UCSplitContainer(spltShapeFill)
        spltShapeFill.SplitterDistance = CInt(25 * Globals.PresentationPro.ScalePct)
        shapeOutlineSplitContainer = New UCSplitContainer(spltShapeOutline)
        shapeOutlineSplitContainer.CollapsePanel2()
        shapeEffectsSplitContainer = New UCSplitContainer(spltShapeEffects)
        shapeEffectsSplitContainer.CollapsePanel2()
        shapeStylesSplitContainer = New UCSplitContainer(spltShapeStyles)
        shapeStylesSplitContainer.CollapsePanel2()

        MoveMainButton()
    End Sub

    ''' <summary>
    ''' Places the make button 5 scaled pixels below the bottom of the shape-styles section, the
    ''' lowest section. Any code that resizes or moves that section must call this afterwards.
    ''' </summary>
    Public Sub MoveMainButton()
        btnMake.Top = CInt(spltShapeStyles.Top + spltShapeStyles.Height + 5 * Globals.PresentationPro.ScalePct)

        'If the scale is not 1, move the button down 10 pixels
        If Globals.PresentationPro.ScalePct = 1 Then Exit Sub
        btnMake.Top += 10
    End Sub

    ''' <summary>
    ''' Copies the saved "Timeline" style defaults into the fill, outline, 3-D and font controls.
    ''' LoadTimelineTools calls it only on the first opening, so it does not overwrite what the user
    ''' has changed in that session.
    ''' </summary>
    Private Sub PopulateShapeStyleOptions(ByVal prez As PowerPoint.Presentation, ByVal slideId As Integer)
        With Globals.PresentationPro.Defaults("Timeline")
            'Shape Fill
            lblFillColor.BackColor = Color.FromArgb(.MainShapeARGB)
            If .GradientFill = True Then
                radGradientFill.Checked = True
            Else
                radSolidFill.Checked = True
            End If
            'Shape Outline
            lblOutlineColor.BackColor = Color.FromArgb(.OutlineColorARGB)
            If .IncludeOutline = True Then
                radIncludeOutline.Checked = True
                ' The width is only loaded when an outline is included. With no outline the
                ' up/down control keeps its previous value, and Outline_CheckedChanged disables
                ' it.
                upDownOutlineWidth.Value = CDec(.OutlineWidth)
            Else
                radNoOutline.Checked = True
            End If
            'Third-dimension
            chkAddTopBevel.Checked = .TopBevel
            chkAddshadow.Checked = .shadow
            'Font
            lblFontColor.BackColor = Color.FromArgb(.FontColorARGB)
            cboFontSize.Text = CStr(.FontSize)
            chkBold.Checked = .FontBold
            chkItalic.Checked = .FontItalic
            chkUnderline.Checked = .FontUnderline
        End With
    End Sub

    ''' <summary>
    ''' The order matters here. Input is validated and snapped first, the old timeline is read
    ''' before it is destroyed so the two can be compared, and the new shapes are created before
    ''' dependent shapes (tasks, status line, swimlanes, legend) are re-fitted to it.
    ''' </summary>
    Private Sub btnMakeTimeline_Click(sender As Object, e As EventArgs) Handles btnMake.Click
        'CREATE VARIABLES
        Dim pptPres As PowerPoint.Presentation
        Dim activeSlideId As Integer
        Dim brasatecTaskShapeExists As Boolean = False
        Dim statusLineShape As PowerPoint.Shape = Nothing
        Dim styles As ShapeStyles
        Dim oldTimeline As Timeline = Nothing

        'CHECK INPUT
        If TimelineInputIsOkay() = False Then Exit Sub

        'GET PRESENTAION
        pptPres = Globals.PresentationPro.PPTApp.ActivePresentation
        ' Reading SlideRange.SlideID throws when the selection is not exactly one slide, for
        ' example when nothing or several slides are selected. In that case the user is told and
        ' nothing is changed.
        Try
            activeSlideId = Globals.PresentationPro.PPTApp.ActiveWindow.Selection.SlideRange.SlideID
        Catch ex As Exception
            MsgBox("Please select a valid slide to make a timeline on.", vbCritical, "Presentation Professional")
            Exit Sub
        End Try

        ' Starts a fresh undo entry before any shapes are touched, so the user can undo the
        ' destroy-and-rebuild that follows as one step.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        'GET THE TIMELINE OBJECT OF THE TIMELINE THAT MAY ALREADY EXIST
        oldTimeline = Timeline.ReturnTimelineObject(pptPres, activeSlideId)

        'REMOVE ANY TIMELINE THAT EXISTS ON THE SLIDE
        Timeline.DestroyTimeline(pptPres, activeSlideId)

        'CREATE THE SHAPE STYLES OBJECT
        styles = CreateTimelineShapeStylesObject()

        'CREATE TIMELINE OBJECT
        Dim DateS As Date = dtStart.Value

        'set finish date
        Dim DateF As Date = dtFinish.Value

        ' The margin and height boxes hold inches, and PowerPoint positions use points, so each
        ' value is multiplied by 72. For example, 1.5 in becomes 108 pt.
        ' PopulateValsFromExistingTimeline divides by 72 to reverse this.
        Dim timeLeft As Double = CDbl(cboLeft.Text) * 72
        Dim timeRight As Double = CDbl(cboRight.Text) * 72
        Dim timeTop As Double = CDbl(cboTop.Text) * 72
        Dim timeIncHeight As Double = CDbl(cboIncrementHeight.Text) * 72
        Dim timeYearLabels As Boolean = chkYearLabels.Checked
        Dim timeFormat As String = cboTimelineFormat.Text
        Dim timeContrastingShades As Boolean = chkContrastingShades.Checked
        Dim timeQuarterFormat As String = cboQuarterFormat.Text
        Dim timeMonthFormat As String = cboMonthFormat.Text
        Dim timeDayFormat As String = cboDayFormat.Text
        Dim timeHourFormat As String = cboHourFormat.Text
        Dim timeVerticalGrid As Boolean = chkAddVerticalGrid.Checked
        Dim timeVerticalGridHeight As String = cboGridHeight.Text
        ' The gridline frequency is always EveryHour here, whatever scale is chosen. The grid
        ' colour goes from the label's ARGB to the RGB integer the timeline stores.
        Dim timeVertGridFrequency As FentaLin.Timeline.GridlineFrequency = FentaLin.Timeline.GridlineFrequency.EveryHour
        Dim timeVertGridColor As Integer = ColorUtilities.ARGBToRGB(lblGridLineColor.BackColor.ToArgb)
        Dim newTimeline As New Timeline(DateS, DateF, timeLeft, timeRight, timeTop, timeIncHeight, timeYearLabels,
                                    timeFormat, timeContrastingShades,
                                    timeQuarterFormat, timeMonthFormat, timeDayFormat, timeHourFormat,
                                    timeVerticalGrid, timeVerticalGridHeight, timeVertGridFrequency, timeVertGridColor, styles)

        ' Increment shapes are sent back right after creation. After the swimlanes are restacked
        ' further down, they are sent back again.
        newTimeline.CreateTimeline(pptPres, activeSlideId)

        'SEND INCREMENT SHAPES TO BACK
        newTimeline.SendTimelineIncrementShapesBack()

        'DETERMINE IF ANY BRASATEC TASK SHAPES EXIST
        For Each shp As PowerPoint.Shape In pptPres.Slides.FindBySlideID(activeSlideId).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                brasatecTaskShapeExists = True
                Exit For
            End If
        Next

        'IF THE TIMELINE ALREADY EXISTED, IF IT'S CHANGED POSITION OR ITS TIMESCALE HAS BEEN CHANGED, THEN ASK USER IF THEY WANT TO UPDATE THE EXISTING TASKS
        If brasatecTaskShapeExists AndAlso oldTimeline IsNot Nothing Then
            ' The user is only asked when the slide already had a timeline, has task shapes, and
            ' the margins or dates differed. Answering No leaves the task shapes where they were.
            If TimelineMoveOrChangeTimescale(oldTimeline, newTimeline) Then
                If MsgBox("Would you like to update the existing task shapes to the timeline?", _
                              vbYesNo + MsgBoxStyle.Question, "BRASATEC Presentation Professional") = MsgBoxResult.Yes Then _
                    Task.UpdateAllTaskShapesToTimeline(newTimeline)
            End If
        End If

        'GET THE STATUS LINE SHAPE PROPERTIES; IF IT EXISTS ON THE TIMELINE, ADD A NEW STATUS LINE
        statusLineShape = StatusLine.GetStatusLineShape(pptPres, activeSlideId)
        If Not statusLineShape Is Nothing Then
            StatusLine.AddStatusLine(StatusLine.GetStatusLineDate(statusLineShape), StatusLine.GetStatusLineStyle(statusLineShape), statusLineShape.Line.Weight, statusLineShape.Line.ForeColor.RGB)
        End If

        'RESET SWIMLANES POSITION ON THE TIMELINE AND MOVE SWIMLANES TO BACK
        Swimlane.ResetSwimlanes(pptPres, activeSlideId)
        Swimlane.SendSwimlanesToBack(pptPres, activeSlideId)

        'SEND INCREMENT CONTRASTING SHADES AND GRIDLINES SHAPES BACK
        Try
            ' Any exception from fetching or reordering the increment range is swallowed, so the
            ' legend and button updates below still run.
            Timeline.GetTimelineIncrementShapeRange(pptPres, activeSlideId).ZOrder(Office.MsoZOrderCmd.msoSendToBack)
        Catch ex As Exception
        End Try

        'IF USER CHOOSES NOT TO ADD A LEGEND, PERFORM THE FOLLOWING
        If chkAddLegend.Checked = False Then
            'IF CHECKBOX "FOLLOW TIMELINE LEGEND" IS STILL VISIBLE, PERFORM THE FOLLOWING
            If chkFollowLegend.Visible Then
                'RETURN THE LEGEND SHAPE FOR ITS DIMENSION AND STYLES
                Dim legendShape As PowerPoint.Shape = Legend.ReturnLegendShape(pptPres, activeSlideId, "Timeline")

                'IF NO LEGEND SHAPE, WHICH IMPLIES THAT IT HAS JUST BEEN DELETED AND THE USER DECIDE NOT TO ADD A LEGEND, UNCHECK THE CHECKBOX "FOLLOW TIMELINE LEGEND"
                If legendShape Is Nothing Then
                    chkFollowLegend.Checked = False
                    chkFollowLegend.Visible = False

                    'UPDATE USER INTERFACE OFFSET
                    spltShapeStyles.Height -= 30 * Globals.PresentationPro.ScalePct
                    tabShapeStyles.Top -= 30 * Globals.PresentationPro.ScalePct
                    chkContrastingShades.Top -= 30 * Globals.PresentationPro.ScalePct
                    chkAddLegend.Top -= 30 * Globals.PresentationPro.ScalePct
                End If
            End If
        Else
            If chkFollowLegend.Checked = False Then
                ' The legend is drawn with the same styles object as the timeline. Checking the
                ' follow box below raises chkFollowLegend_CheckedChanged, which hides the style
                ' tab and the add-legend box.
                Legend.AddLegend("Timeline", "Rectangle", styles)

                'UPDATE UI OFFSET TO UNHIDE CONTROLS
                tabShapeStyles.Top = CInt(chkFollowLegend.Top + 30 * Globals.PresentationPro.ScalePct)
                chkFollowLegend.Visible = True
                chkFollowLegend.Checked = True
            End If
        End If
        MoveMainButton()
        ' Clicking again rebuilds the timeline in place, because the existing one on the slide is
        ' destroyed first.
        btnMake.Text = "Edit Timeline"
    End Sub

    ''' <summary>
    ''' Returns True when the left margin, right margin, start or finish differ. Changes to the top
    ''' margin, increment height, format or styles do not count. For example, a start moved from 1
    ''' Jan to 1 Feb returns True, and a top margin changed from 72 to 108 pt returns False.
    ''' </summary>
    Private Function TimelineMoveOrChangeTimescale(ByVal oldTimeline As Timeline, ByVal newTimeline As Timeline) As Boolean
        Dim propertyIsChanged As Boolean = False
        If Not oldTimeline.LeftMargin = newTimeline.LeftMargin Or _
            Not oldTimeline.RightMargin = newTimeline.RightMargin Or _
            Not oldTimeline.Start = newTimeline.Start Or _
            Not oldTimeline.Finish = newTimeline.Finish Then

            propertyIsChanged = True
        End If
        Return propertyIsChanged
    End Function

    ''' <summary>
    ''' When "follow legend" is checked and a timeline legend exists, the styles are copied from
    ''' that legend shape. Otherwise, and also when the legend has since been removed, they are
    ''' built from the style controls. Colours go from ARGB to RGB, and the font size is parsed from
    ''' text that TimelineInputIsOkay has already checked.
    ''' </summary>
    Private Function CreateTimelineShapeStylesObject() As ShapeStyles
        'DECLARE VARIABLES
        Dim styles As ShapeStyles

        'CREATE SHAPE STYLES OBJECT TO BE USED TO CREATE LEGEND SHAPE; OR IF A LEGEND ALREADY EXISTS ON PAGE, CREATE SHAPE STYLES OBJECT FROM EXISTING LEGEND
        If chkFollowLegend.Checked Then
            Dim legendShape As PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), "Timeline")
            If Not legendShape Is Nothing Then
                styles = New ShapeStyles(legendShape)
            Else
                ' The positional arguments are the shape type, gradient flag, fill values, outline
                ' flag, colour and width, bevel, shadow, font colour and size, alignment and font
                ' flags. The two zeros are passed unchanged in both branches.
                styles = New ShapeStyles("Rectangle", radGradientFill.Checked, 0,
                                              ColorUtilities.ARGBToRGB(lblFillColor.BackColor.ToArgb), 0,
                                              radIncludeOutline.Checked,
                                              ColorUtilities.ARGBToRGB(lblOutlineColor.BackColor.ToArgb),
                                              CDbl(upDownOutlineWidth.Value), chkAddTopBevel.Checked,
                                              chkAddshadow.Checked, ColorUtilities.ARGBToRGB(lblFontColor.BackColor.ToArgb),
                                              CDbl(cboFontSize.Text), "Center", chkBold.Checked,
                                              chkItalic.Checked, chkUnderline.Checked)
            End If
        Else
            styles = New ShapeStyles("Rectangle", radGradientFill.Checked, 0,
                                              ColorUtilities.ARGBToRGB(lblFillColor.BackColor.ToArgb), 0,
                                              radIncludeOutline.Checked,
                                              ColorUtilities.ARGBToRGB(lblOutlineColor.BackColor.ToArgb),
                                              CDbl(upDownOutlineWidth.Value), chkAddTopBevel.Checked,
                                              chkAddshadow.Checked, ColorUtilities.ARGBToRGB(lblFontColor.BackColor.ToArgb),
                                              CDbl(cboFontSize.Text), "Center", chkBold.Checked,
                                              chkItalic.Checked, chkUnderline.Checked)
        End If
        Return styles
    End Function

    ''' <summary>
    ''' Snaps the picker dates to the chosen scale before checking them. Each assignment changes the
    ''' pickers, so dt_ValueChanged runs for each one.
    ''' </summary>
    Private Function TimelineInputIsOkay() As Boolean

        ' The error count and message are passed ByRef to each CheckControlInput call, which
        ' increments and appends to them. Every failing field is therefore reported in one message
        ' box instead of stopping at the first.
        Dim errCount As Integer = 0
        Dim sErrMsg As String
        Dim blnOkay As Boolean = False

        ' Matching here is on lowercased text. Formats without a case, such as "Weekly", keep
        ' their dates unchanged.
        Select Case cboTimelineFormat.Text.ToLower
            Case "yearly"
                dtStart.Value = New Date(dtStart.Value.Year, 1, 1)
                dtFinish.Value = New Date(dtFinish.Value.Year, 12, 31)
            Case "quarterly"
                ' The start moves to the first day of its quarter, and the finish to the last day
                ' of its quarter. For example, 14 May to 3 Nov becomes 1 Apr to 31 Dec.
                Select Case dtStart.Value.Month
                    Case 1 To 3
                        dtStart.Value = New Date(dtStart.Value.Year, 1, 1)
                    Case 4 To 6
                        dtStart.Value = New Date(dtStart.Value.Year, 4, 1)
                    Case 7 To 9
                        dtStart.Value = New Date(dtStart.Value.Year, 7, 1)
                    Case 10 To 12
                        dtStart.Value = New Date(dtStart.Value.Year, 10, 1)
                End Select

                Select Case dtFinish.Value.Month
                    Case 1 To 3
                        dtFinish.Value = New Date(dtFinish.Value.Year, 3, 31)

                    Case 4 To 6
                        dtFinish.Value = New Date(dtFinish.Value.Year, 6, 30)

                    Case 7 To 9
                        dtFinish.Value = New Date(dtFinish.Value.Year, 9, 30)

                    Case 10 To 12
                        dtFinish.Value = New Date(dtFinish.Value.Year, 12, 31)
                End Select
            Case "quarterly & monthly", "monthly"
                dtStart.Value = New Date(dtStart.Value.Year, dtStart.Value.Month, 1)
                ' The monthly finish goes to day 28 of its month. For example, 15 Dec 2024 becomes
                ' 28 Dec 2024.
                dtFinish.Value = New Date(dtFinish.Value.Year, dtFinish.Value.Month, 28)
            Case "monthly & daily", "daily"
                ' Daily scales cover whole days, from midnight to 23:59. Hourly scales cover whole
                ' hours, from :00 to :59.
                dtStart.Value = New Date(dtStart.Value.Year, dtStart.Value.Month, dtStart.Value.Day, 0, 0, 0)
                dtFinish.Value = New Date(dtFinish.Value.Year, dtFinish.Value.Month, dtFinish.Value.Day, 23, 59, 0)
            Case "daily & hourly", "hourly"
                dtStart.Value = New Date(dtStart.Value.Year, dtStart.Value.Month, dtStart.Value.Day, dtStart.Value.Hour, 0, 0)
                dtFinish.Value = New Date(dtFinish.Value.Year, dtFinish.Value.Month, dtFinish.Value.Day, dtFinish.Value.Hour, 59, 0)
        End Select

        'VALIDATE INPUT
        If dtStart.Value > dtFinish.Value Then
            MsgBox("Timeline finish date cannot be before the timeline start date. Please update start/finish dates", vbCritical, "BRASATEC Presentation Professional")
            Return False
        End If

        ' This count is taken before the field checks below, so a bad format or margin is reported
        ' only once the date range passes.
        If GetTimelineIncrementNumber() > MAX_INCREMENTS Then
            MsgBox("A timeline cannot be made that exceeds " & MAX_INCREMENTS & " increments. Please update start/finish dates", vbCritical, "BRASATEC Presentation Professional")
            Return False
        End If

        sErrMsg = "Please correct your input for the following items: " & vbNewLine
        ' The "options" check requires the text to match one of the box's own items. The margin
        ' and height checks only require a number.
        CheckControlInput(cboTimelineFormat, "Timeline Format", errCount, sErrMsg, "options")
        CheckControlInput(cboQuarterFormat, "Quarter Format", errCount, sErrMsg, "options")
        CheckControlInput(cboMonthFormat, "Month Format", errCount, sErrMsg, "options")
        CheckControlInput(cboDayFormat, "Day Format", errCount, sErrMsg, "options")
        CheckControlInput(cboHourFormat, "Hour Format", errCount, sErrMsg, "options")

        CheckControlInput(cboLeft, "Left Margin", errCount, sErrMsg)
        CheckControlInput(cboRight, "Right Margin", errCount, sErrMsg)
        CheckControlInput(cboTop, "Top Margin", errCount, sErrMsg)
        CheckControlInput(cboIncrementHeight, "Increment Height", errCount, sErrMsg)

        CheckControlInput(cboFontSize, "Font size", errCount, sErrMsg)
        ' The font size is checked twice: once for being numeric, and once against
        ' FontSizeIsOkay's rule. Each failure adds its own line.
        If Not InputValidation.FontSizeIsOkay(cboFontSize.Text) Then
            errCount += 1
            sErrMsg += vbNewLine & "Invalid font size."
        End If

        If errCount > 0 Then
            MsgBox(sErrMsg, MsgBoxStyle.Critical, "Presentation Professional")
            blnOkay = False
        Else
            blnOkay = True
        End If

        Return blnOkay
    End Function

    ''' <summary>
    ''' Counts the increment boundaries between the two dates with DateDiff and adds one. For
    ''' example, Monthly from Jan to Dec 2024 gives 11 + 1 = 12, and Daily from 00:00 to 23:59 on
    ''' the same day gives 0 + 1 = 1. Matching is case-sensitive here, unlike TimelineInputIsOkay,
    ''' so text that matches no case returns 9 + 1 = 10.
    ''' </summary>
    Private Function GetTimelineIncrementNumber()
        Dim iNumberIncrements As Integer

        Select Case cboTimelineFormat.Text
            Case "Yearly"
                iNumberIncrements = DateDiff(DateInterval.Year, dtStart.Value, dtFinish.Value)
            Case "Half Yearly"
                iNumberIncrements = DateDiff(DateInterval.Year, dtStart.Value, dtFinish.Value)
            Case "Quarterly"
                iNumberIncrements = DateDiff(DateInterval.Quarter, dtStart.Value, dtFinish.Value)
            Case "Quarterly & Monthly"
                iNumberIncrements = DateDiff(DateInterval.Month, dtStart.Value, dtFinish.Value)
            Case "Monthly"
                iNumberIncrements = DateDiff(DateInterval.Month, dtStart.Value, dtFinish.Value)
            Case "Monthly & Weekly"
                ' DateDiff with WeekOfYear counts week-start boundaries crossed, not seven-day
                ' blocks.
                iNumberIncrements = DateDiff(DateInterval.WeekOfYear, dtStart.Value, dtFinish.Value)
            Case "Weekly"
                iNumberIncrements = DateDiff(DateInterval.WeekOfYear, dtStart.Value, dtFinish.Value)
            Case "Monthly & Daily"
                iNumberIncrements = DateDiff(DateInterval.Day, dtStart.Value, dtFinish.Value)
            Case "Daily"
                iNumberIncrements = DateDiff(DateInterval.Day, dtStart.Value, dtFinish.Value)
            Case "Daily & Hourly"
                iNumberIncrements = DateDiff(DateInterval.Hour, dtStart.Value, dtFinish.Value)
            Case "Hourly"
                iNumberIncrements = DateDiff(DateInterval.Hour, dtStart.Value, dtFinish.Value)
            Case Else
                iNumberIncrements = 9
        End Select
        Return iNumberIncrements + 1
    End Function

    ''' <summary>
    ''' Appends one line to msg and adds one to errCount for each failure, and tints the failing
    ''' control. It never clears the tint. The TextChanged handlers do that when the text becomes
    ''' valid.
    ''' </summary>
    Private Sub CheckControlInput(ByVal ctrl As Control, ByVal controlNameForMessage As String, _
                                  ByRef errCount As Integer, ByRef msg As String, Optional ByVal checkType As String = "")
        'GET THE NAME OF THE CONTROL
        Dim type As String = ctrl.GetType().ToString
        Dim comboInput() As String = New String(0) {}
        Dim combo As ComboBox
        Dim c As Integer

        If Not CBool(InStr(LCase(type), "combobox")) = 0 Then
            'CAST THE CONTROL INTO A COMBO BOX
            combo = CType(ctrl, ComboBox)
            If checkType = "options" Then
                ' The items are copied into a string array because InputIsValidOption takes a list
                ' of allowed strings. A box with no items gives an empty array.
                ReDim comboInput(combo.Items.Count - 1)
                For c = 0 To combo.Items.Count - 1
                    comboInput(c) = CStr(combo.Items(c))
                Next
                If Not InputValidation.InputIsValidOption(combo.Text, comboInput) Then
                    'string input is not an option// offset value// change back color and text
                    errCount += 1
                    msg = msg & vbNewLine & "Please enter a valid input for " & controlNameForMessage
                    ctrl.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
                End If
            Else
                If Not InputValidation.InputIsNumeric(combo.Text) Then
                    'not numeric// offset value// change back color and text
                    errCount += 1
                    msg = msg & vbNewLine & "Please enter a valid number value for " & controlNameForMessage
                    ctrl.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
                End If
            End If
        ElseIf Not CBool(InStr(LCase(type), "numericupdown")) = 0 Then
            'CAST INTO A UP/DOWN CONTROL
            If Not InputValidation.InputIsInteger(CStr(CType(ctrl, NumericUpDown).Value)) Then
                'not numeric// offset value// change back color and text
                errCount += 1
                msg = msg & vbNewLine & "Please enter a valid whole number for " & controlNameForMessage
                ctrl.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public entry point for refreshing the panel. The steps run in order: grid height options,
    ''' first-time defaults, legend layout, then values from any existing timeline, which override
    ''' the defaults. firstTimeOpening is cleared last because ChangeStylesPanelIfLegendIsOnPage
    ''' reads it.
    ''' </summary>
    Public Sub LoadTimelineTools()
        'GET PRESENTATION AND SLIDEID
        Dim pptPres As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim activeSlideId As Integer = PPTUtilities.GetActiveSlideID()

        btnMake.Text = "Make Timeline"
        ComboBoxPopulator.PopulateCBGridHeight(cboGridHeight)
        ' The grid height list is rebuilt on every call, so it is filled here rather than in the
        ' Load handler.
        cboGridHeight.Text = Globals.PresentationPro.Defaults.TimelineDefaults.VerticalGridHeight

        If firstTimeOpening Then
            PopulateShapeStyleOptions(pptPres, activeSlideId)
            LoadTimelineToolsDefaults()
        End If

        ChangeStylesPanelIfLegendIsOnPage()

        'populate values if a timeline exists on slide
        PopulateValsFromExistingTimeline()

        firstTimeOpening = False
    End Sub

    ''' <summary>
    ''' Resets the scale, increment-format, margin, grid and font-size controls to the saved
    ''' defaults. Setting cboTimelineFormat.Text raises its TextChanged handlers, which update
    ''' picker formats and enabled boxes.
    ''' </summary>
    Private Sub LoadTimelineToolsDefaults()
        'populate the fields of the newly opened ribbon
        Dim pptPres As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim activeSlideId As Integer = PPTUtilities.GetActiveSlideID()
        'MISC SECTION
        cboTimelineFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat
        'ADD QUARTERS SECTION
        cboQuarterFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.QuarterFormat
        cboMonthFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.MonthFormat
        cboDayFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.DayFormat
        cboHourFormat.Text = Globals.PresentationPro.Defaults.TimelineDefaults.HourFormat
        cboLeft.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.LeftMargin)
        cboRight.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.RightMargin)
        cboTop.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.TopMargin)
        cboIncrementHeight.Text = CStr(Globals.PresentationPro.Defaults.TimelineDefaults.IncrementHeight)
        chkYearLabels.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.AddYearLabels
        'ADD FILLS SECTION
        chkContrastingShades.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.ContrastingShades
        'ADD VERTICAL GRID SECTION
        chkAddVerticalGrid.Checked = Globals.PresentationPro.Defaults.TimelineDefaults.AddVerticalGrid
        lblGridLineColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.TimelineDefaults.GridColorARGB)

        'FONT DEFAULTS
        cboFontSize.Text = CStr(Globals.PresentationPro.Defaults("Timeline").FontSize)

    End Sub

    ''' <summary>
    ''' When a timeline legend is on the slide, the follow checkbox is shown and checked. Otherwise
    ''' the checkbox is hidden, and the controls below it move up 30 scaled pixels.
    ''' </summary>
    Private Sub ChangeStylesPanelIfLegendIsOnPage()
        If Not Legend.ReturnLegendShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), "timeline") Is Nothing Then
            'PERFORMS THE FOLLOWING IF LEGEND HAS BEEN DETERMINED EXISTS ON PAGE
            chkFollowLegend.Visible = True
            chkFollowLegend.Checked = True
        Else
            'UPDATE UI 
            If chkFollowLegend.Visible Then
                chkFollowLegend.Checked = False
                chkFollowLegend.Visible = False

                'UPDATE USER INTERFACE OFFSET
                chkContrastingShades.Top -= 30 * Globals.PresentationPro.ScalePct
                chkAddLegend.Top -= 30 * Globals.PresentationPro.ScalePct
                tabShapeStyles.Top -= 30 * Globals.PresentationPro.ScalePct

                ' The live height is only reduced while the styles panel is open. On the first
                ' opening the stored expanded height of panel 2 is also reduced, so that a later
                ' expand uses the smaller size.
                If Not spltShapeStyles.Panel2Collapsed Then
                    spltShapeStyles.Height -= 30 * Globals.PresentationPro.ScalePct
                End If
                If firstTimeOpening = True Then
                    shapeStylesSplitContainer.AddPanel2Height(CInt(-30 * Globals.PresentationPro.ScalePct))
                End If
            End If
            'IF USER DELETES THE LEGEND WITH "FOLLOW TIMELINE LEGEND" CHECKED, THE FOLLOWING UPDATES THE UI
            If chkFollowLegend.Checked Or firstTimeOpening Then
                chkFollowLegend.Checked = False
                chkFollowLegend.Visible = False
                chkContrastingShades.Top -= 30 * Globals.PresentationPro.ScalePct
                chkAddLegend.Top -= 30 * Globals.PresentationPro.ScalePct
                tabShapeStyles.Top -= 30 * Globals.PresentationPro.ScalePct

                If Not spltShapeStyles.Panel2Collapsed Then
                    spltShapeStyles.Height -= 30 * Globals.PresentationPro.ScalePct
                End If
                If firstTimeOpening = True Then
                    shapeStylesSplitContainer.AddPanel2Height(CInt(-30 * Globals.PresentationPro.ScalePct))
                End If
            End If
        End If

        MoveMainButton()
    End Sub

    ''' <summary>
    ''' A lighter version of the legend check: when a legend exists it shows and checks the follow
    ''' box and places the style tab 30 scaled pixels below it, and it moves no other controls.
    ''' </summary>
    Private Sub UpdateOptionsIfTimelineLegendExists()
        If Not Legend.ReturnLegendShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), "timeline") Is Nothing Then
            tabShapeStyles.Top = CInt(chkFollowLegend.Top + 30 * Globals.PresentationPro.ScalePct)
            chkFollowLegend.Visible = True
            chkFollowLegend.Checked = True
        Else
            If chkFollowLegend.Visible Then
                chkFollowLegend.Checked = False
                chkFollowLegend.Visible = False
            End If
        End If

        MoveMainButton()
    End Sub

    ''' <summary>
    ''' When the slide has a timeline, every control is loaded from it and the button reads "Edit
    ''' Timeline". Otherwise the span comes from the selected project tasks, or from a default
    ''' length for the current format.
    ''' </summary>
    Private Sub PopulateValsFromExistingTimeline()
        'DECLARE VARIABLES
        Dim existTimeline As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())

        'PERFORM STEPS IF TIMELINE OBJECT EXISTS
        If Not existTimeline Is Nothing Then
            dtStart.Value = existTimeline.Start
            dtFinish.Value = existTimeline.Finish
            cboTimelineFormat.Text = existTimeline.TimelineFormat
            If existTimeline.QuarterFormat <> "" Then cboQuarterFormat.Text = existTimeline.QuarterFormat
            If existTimeline.MonthFormat <> "" Then cboMonthFormat.Text = existTimeline.MonthFormat
            If existTimeline.DayFormat <> "" Then cboDayFormat.Text = existTimeline.DayFormat
            If existTimeline.HourFormat <> "" Then cboHourFormat.Text = existTimeline.HourFormat
            ' Stored points are turned back into inches rounded to four places. For example, 108
            ' pt gives 1.5. The grid height is rounded to one place.
            cboLeft.Text = CStr(Math.Round(existTimeline.LeftMargin / 72, 4))
            cboRight.Text = CStr(Math.Round(existTimeline.RightMargin / 72, 4))
            cboTop.Text = CStr(Math.Round(existTimeline.TopMargin / 72, 4))
            cboIncrementHeight.Text = CStr(Math.Round(existTimeline.IncrementHeight / 72, 4))
            chkYearLabels.Checked = existTimeline.HasYearLabels
            chkContrastingShades.Checked = existTimeline.HasContrastingShades
            chkAddVerticalGrid.Checked = existTimeline.HasVerticalGrid
            cboGridHeight.Text = CStr(Math.Round(existTimeline.VerticalGridHeight / 72, 1))
            ColorUtilities.SetLabelColor(lblGridLineColor, existTimeline.GridLineColorRGB)

            'ASSIGN STYLE FORMAT VALUES FROM OBJECT
            ColorUtilities.SetLabelColor(lblFillColor, existTimeline.FillColorRGB)
            If existTimeline.HasGradient = True Then
                radGradientFill.Checked = True
            Else
                radSolidFill.Checked = True
            End If
            If existTimeline.HasOutline = True Then
                radIncludeOutline.Checked = True
            Else
                radNoOutline.Checked = True
            End If
            ColorUtilities.SetLabelColor(lblOutlineColor, existTimeline.OutlineColorRGB)
            ' A stored weight of zero or less leaves the up/down value as it was. This avoids
            ' writing a value the control may reject.
            If existTimeline.OutlineWeight > 0 Then upDownOutlineWidth.Value = CDec(existTimeline.OutlineWeight)
            If existTimeline.HasBevel = True Then
                chkAddTopBevel.Checked = True
            Else
                chkAddTopBevel.Checked = False
            End If
            If existTimeline.HasShadow = True Then
                chkAddshadow.Checked = True
            Else
                chkAddshadow.Checked = False
            End If
            ColorUtilities.SetLabelColor(lblFontColor, existTimeline.FontColorRGB)
            cboFontSize.Text = CStr(existTimeline.FontSize)
            If existTimeline.FontBold = True Then
                chkBold.Checked = True
            Else
                chkBold.Checked = False
            End If
            If existTimeline.FontItalic = True Then
                chkItalic.Checked = True
            Else
                chkItalic.Checked = False
            End If
            If existTimeline.FontUnderline = True Then
                chkUnderline.Checked = True
            Else
                chkUnderline.Checked = False
            End If

            'CHANGE BUTTON TEXT
            btnMake.Text = "Edit Timeline"

        ElseIf MSPUtilities.ProjectIsOpen() Then
            'IF TIMELINE DOES NOT EXIST ON SLIDE AND IF PROJECT IS OPEN, PERFORMS THE FOLLOWING

            'GET MIN/MAX DATE ACROSS TIMELINE
            dtStart.Value = MSPUtilities.GetSelectedTasksMinStart("Start")
            dtFinish.Value = MSPUtilities.GetSelectedTasksMaxFinish("Finish")
        ElseIf cboTimelineFormat.Text.ToLower = "yearly" Then
            ' The default spans are 10 years, 12 quarters, 12 months, 20 days or 24 hours after
            ' the current start. With an unrecognised format the finish is left unchanged.
            dtFinish.Value = DateAdd(DateInterval.Year, 10, dtStart.Value)
        ElseIf cboTimelineFormat.Text.ToLower = "quarterly" Then
            dtFinish.Value = DateAdd(DateInterval.Quarter, 12, dtStart.Value)
        ElseIf cboTimelineFormat.Text.ToLower = "quarterly & monthly" Or cboTimelineFormat.Text.ToLower = "monthly" Then
            dtFinish.Value = DateAdd(DateInterval.Month, 12, dtStart.Value)
        ElseIf cboTimelineFormat.Text.ToLower = "monthly & daily" Or cboTimelineFormat.Text.ToLower = "daily" Then
            dtFinish.Value = DateAdd(DateInterval.Day, 20, dtStart.Value)
        ElseIf cboTimelineFormat.Text.ToLower = "daily & hourly" Or cboTimelineFormat.Text.ToLower = "hourly" Then
            dtFinish.Value = DateAdd(DateInterval.Hour, 24, dtStart.Value)
        End If
    End Sub

    ''' <summary>
    ''' Maps the lowercased scale text to a DateInterval. Text that matches no case falls out of the
    ''' Select, and the function returns the enum's default value.
    ''' </summary>
    Private Function GetFormatInterval() As DateInterval
        Select Case cboTimelineFormat.Text.ToLower
            Case "yearly"
                Return DateInterval.Year
            Case "quaterly"
                Return DateInterval.Quarter
            Case "quarterly & monthly", "monthly"
                Return DateInterval.Month
            Case "monthly & daily", "daily"
                Return DateInterval.Day
            Case "daily & hourly", "hourly"
                Return DateInterval.Hour
        End Select
    End Function

#Region "EVENT HANDLER"

    ''' <summary>
    ''' Sets the picker display format and enables only the label-format boxes the scale uses. For
    ''' example, "Monthly &amp; Daily" enables the month and day boxes. Year labels are turned off
    ''' for "Yearly", since each increment is already a year.
    ''' </summary>
    Private Sub cboTimelineFormat_TextChanged(sender As Object, e As EventArgs) Handles cboTimelineFormat.TextChanged
        Select Case cboTimelineFormat.Text
            Case "Yearly"
                dtStart.CustomFormat = "yyyy"
                dtFinish.CustomFormat = "yyyy"
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = False
                cboDayFormat.Enabled = False
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = False
            Case "Quarterly"
                ' The quarter number is part of the format string itself, so it goes stale
                ' whenever the date changes. dt_ValueChanged rebuilds it for that reason.
                dtStart.CustomFormat = "Q" & Timeline.GetQuarter(dtStart.Value.Month) & " yyyy"
                dtFinish.CustomFormat = "Q" & Timeline.GetQuarter(dtFinish.Value.Month) & " yyyy"

                cboQuarterFormat.Enabled = True
                cboMonthFormat.Enabled = False
                cboDayFormat.Enabled = False
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = True
            Case "Quarterly & Monthly"
                dtStart.CustomFormat = "MM/yyyy"
                dtFinish.CustomFormat = "MM/yyyy"
                cboQuarterFormat.Enabled = True
                cboMonthFormat.Enabled = True
                cboDayFormat.Enabled = False
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = True
            Case "Monthly"
                dtStart.CustomFormat = "MM/yyyy"
                dtFinish.CustomFormat = "MM/yyyy"
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = True
                cboDayFormat.Enabled = False
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = True
            Case "Monthly & Daily"
                dtStart.CustomFormat = "MM/dd/yyyy"
                dtFinish.CustomFormat = "MM/dd/yyyy"
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = True
                cboDayFormat.Enabled = True
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = True
            Case "Daily"
                dtStart.CustomFormat = "MM/dd/yyyy"
                dtFinish.CustomFormat = "MM/dd/yyyy"
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = False
                cboDayFormat.Enabled = True
                cboHourFormat.Enabled = False
                chkYearLabels.Enabled = True
            Case "Daily & Hourly"
                dtStart.CustomFormat = "M/d/yy h:mm tt"
                dtFinish.CustomFormat = "M/d/yy h:mm tt"
                ' Hourly scales drop the minutes. For example, 9:47 becomes 9:00.
                dtStart.Value = DateAdd(DateInterval.Minute, -dtStart.Value.Minute, dtStart.Value)
                dtFinish.Value = DateAdd(DateInterval.Minute, -dtFinish.Value.Minute, dtFinish.Value)
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = False
                cboDayFormat.Enabled = True
                cboHourFormat.Enabled = True
                chkYearLabels.Enabled = True
            Case "Hourly"
                dtStart.CustomFormat = "M/d/yy h:mm tt"
                dtFinish.CustomFormat = "M/d/yy h:mm tt"
                dtStart.Value = DateAdd(DateInterval.Minute, -dtStart.Value.Minute, dtStart.Value)
                dtFinish.Value = DateAdd(DateInterval.Minute, -dtFinish.Value.Minute, dtFinish.Value)
                cboQuarterFormat.Enabled = False
                cboMonthFormat.Enabled = False
                cboDayFormat.Enabled = False
                cboHourFormat.Enabled = True
                chkYearLabels.Enabled = True
            ' An unknown scale only tints the box. The previous picker formats and enabled states
            ' stay as they were.
            Case Else
                cboTimelineFormat.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
        End Select
    End Sub

    ''' <summary>
    ''' This handler is also attached to cboTimelineFormat.TextChanged, so a change to the scale
    ''' text runs both this validation and cboTimelineFormat_TextChanged.
    ''' </summary>
    Private Sub IncrementFormat_TextChanged(sender As Object, e As EventArgs) Handles cboTimelineFormat.TextChanged, cboDayFormat.TextChanged, cboHourFormat.TextChanged, cboMonthFormat.TextChanged, cboQuarterFormat.TextChanged
        'USE VALIDATION CLASS TO CHECK IF INPUT IS VALID 
        InputValidation.CheckComboBoxIsValidOption(CType(sender, ComboBox), True)
    End Sub

    ''' <summary>
    ''' The sender is tinted when its text is not numeric and reset to white when it is. The
    ''' font-size box is then re-checked on every call, whichever box changed, so its stricter size
    ''' rule decides its final colour.
    ''' </summary>
    Private Sub inches_TextChanged(sender As Object, e As EventArgs) Handles _
        cboLeft.TextChanged, cboRight.TextChanged, _
        cboTop.TextChanged, cboIncrementHeight.TextChanged, _
        cboFontSize.TextChanged

        'DETERMINES IF INPUT IS NUMERIC; IF NOT: CHANGE BACK COLOR
        Dim SenderCtrl As ComboBox = CType(sender, ComboBox)
        If Not InputValidation.InputIsNumeric(SenderCtrl.Text) Then
            SenderCtrl.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
        Else
            SenderCtrl.BackColor = System.Drawing.Color.White
        End If

        'DETERMINE FONT 
        If Not InputValidation.FontSizeIsOkay(cboFontSize.Text) Then
            cboFontSize.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
        Else
            cboFontSize.BackColor = System.Drawing.Color.White
        End If
    End Sub

    Private Sub cboGridHeight_TextChanged(sender As Object, e As EventArgs) Handles cboGridHeight.TextChanged
        ' Besides numbers, the box accepts three named heights, compared case-insensitively: page
        ' height, minus 1 inch, and minus 1/2 inch.
        If Not InputValidation.InputIsNumeric(cboGridHeight.Text) Then
            Select Case cboGridHeight.Text.ToLower
                Case "page height"
                    cboGridHeight.BackColor = System.Drawing.Color.White
                Case "page height minus 1 inch"
                    cboGridHeight.BackColor = System.Drawing.Color.White
                Case "page height minus 1/2 inch"
                    cboGridHeight.BackColor = System.Drawing.Color.White
                Case Else
                    cboGridHeight.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9999")
            End Select
        Else
            cboGridHeight.BackColor = System.Drawing.Color.White
        End If
    End Sub


    ''' <summary>
    ''' sender is used late-bound for both pickers. Setting sender.value re-raises this event only
    ''' when the value actually changes. Once the minutes are zero, the next pass makes no change
    ''' and the chain stops.
    ''' </summary>
    Private Sub dt_ValueChanged(sender As Object, e As EventArgs) Handles dtStart.ValueChanged, dtFinish.ValueChanged
        'CHANGE CUSTOM FORMAT OF DATETIME CONTROL IF FORMAT IS SET TO QUARTERLY
        If cboTimelineFormat.Text = "Quarterly" Then sender.CustomFormat = "Q" & Timeline.GetQuarter(sender.Value.Month) & " yyyy"

        'UPON SHOWING DAILY AND HOURLY FORMAT, SET START/FINISH DATE TO HAVE MINUTE = 0
        If cboTimelineFormat.Text = "Daily & Hourly" Or cboTimelineFormat.Text = "Hourly" Then sender.value = DateAdd(DateInterval.Minute, -sender.value.minute, (sender.value))
    End Sub

    ''' <summary>
    ''' Add-legend is cleared first and then re-checked when following. The add-legend box is then
    ''' hidden together with the style tab, because the legend's own styles are used.
    ''' </summary>
    Private Sub chkFollowLegend_CheckedChanged(sender As Object, e As EventArgs) Handles chkFollowLegend.CheckedChanged
        chkAddLegend.Checked = False
        If chkFollowLegend.Checked = True Then
            'IF FOLLOW TIMELINE LEGEND IS CHECKED (SENDER.CHECKED =TRUE), PERFORM THE FOLLOWING TO ALTER USER INTERFACE
            chkAddLegend.Checked = True
            tabShapeStyles.Visible = False
            chkAddLegend.Visible = False
            ' While panel 2 is open the live height is set directly. When it is collapsed, the
            ' expanded height that is restored later is adjusted instead.
            If spltShapeStyles.Panel2Collapsed = False Then
                spltShapeStyles.Height = CInt(97 * Globals.PresentationPro.ScalePct)
            End If
            shapeStylesSplitContainer.Panel2ExpandedHeight = CInt(72 * Globals.PresentationPro.ScalePct)
            chkContrastingShades.Top = CInt(chkFollowLegend.Top + 30 * Globals.PresentationPro.ScalePct)
        Else
            'IF FOLLOW TIMELINE LEGEND IS UNCHECKED (SENDER.CHECKED =FALSE), PERFORM THE FOLLOWING TO ALTER USER INTERFACE
            tabShapeStyles.Visible = True
            tabShapeStyles.Top = CInt(chkFollowLegend.Top + 30 * Globals.PresentationPro.ScalePct)
            chkAddLegend.Visible = True
            If spltShapeStyles.Panel2Collapsed = False Then
                spltShapeStyles.Height += chkAddLegend.Height
                spltShapeStyles.Height += tabShapeStyles.Height
            Else
                shapeStylesSplitContainer.Panel2ExpandedHeight += chkAddLegend.Height
                shapeStylesSplitContainer.Panel2ExpandedHeight += tabShapeStyles.Height
                ' The splitter distance is subtracted because the expanded height counts only
                ' panel 2, not the header above the splitter.
                shapeStylesSplitContainer.Panel2ExpandedHeight -= spltShapeStyles.SplitterDistance
            End If
            chkAddLegend.Top = CInt(tabShapeStyles.Top + tabShapeStyles.Height + 6 * Globals.PresentationPro.ScalePct)
            chkContrastingShades.Top = CInt(chkAddLegend.Top + 30 * Globals.PresentationPro.ScalePct)
            If spltShapeStyles.Panel2Collapsed = False Then
                spltShapeStyles.Height += 15 * Globals.PresentationPro.ScalePct
            End If
        End If
        ' The splitter goes back to the 25 scaled-pixel header in both branches, then the button
        ' is moved below the resized section.
        spltShapeStyles.SplitterDistance = CInt(25 * Globals.PresentationPro.ScalePct)
        MoveMainButton()
    End Sub

    ''' <summary>
    ''' Keeps the stored expanded height in step with user resizes while panel 2 is open. This is
    ''' skipped during the first opening, when layout code is changing the height itself.
    ''' </summary>
    Private Sub spltShapeStyles_SizeChanged(sender As Object, e As EventArgs) Handles spltShapeStyles.SizeChanged
        If spltShapeStyles.Panel2Collapsed = False And (Not firstTimeOpening) Then
            Try
                shapeStylesSplitContainer.Panel2ExpandedHeight = spltShapeStyles.Height - spltShapeStyles.SplitterDistance
                ' At a scale of exactly 1, another 10 pixels are taken off the stored height. Any
                ' exception from this calculation is ignored.
                If Globals.PresentationPro.ScalePct = 1 Then shapeStylesSplitContainer.Panel2ExpandedHeight -= 10 * Globals.PresentationPro.ScalePct
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both radio buttons. The colour button and width control follow whichever
    ''' radio is checked after the change.
    ''' </summary>
    Private Sub Outline_CheckedChanged(sender As Object, e As EventArgs) Handles radNoOutline.CheckedChanged, radIncludeOutline.CheckedChanged
        If radNoOutline.Checked = True Then
            btnSelectOutlineColor.Enabled = False
            upDownOutlineWidth.Enabled = False
        Else
            btnSelectOutlineColor.Enabled = True
            upDownOutlineWidth.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four colour buttons and picks the matching swatch label by the
    ''' late-bound sender.Name. A renamed button would match no case and do nothing.
    ''' </summary>
    Private Sub btnSelectFillColor_Click(sender As Object, e As EventArgs) Handles _
        btnSelectOutlineColor.Click, btnSelectFillColor.Click, _
        btnSelectFontColor.Click, btnSelectGridLineColor.Click

        Select Case sender.Name
            Case "btnSelectFillColor"
                ColorUtilities.SelectAndSetLabelFillColor(lblFillColor)
            Case "btnSelectOutlineColor"
                ColorUtilities.SelectAndSetLabelFillColor(lblOutlineColor)
            Case "btnSelectFontColor"
                ColorUtilities.SelectAndSetLabelFillColor(lblFontColor)
            Case "btnSelectGridLineColor"
                ColorUtilities.SelectAndSetLabelFillColor(lblGridLineColor)
        End Select
    End Sub
#End Region
End Class
