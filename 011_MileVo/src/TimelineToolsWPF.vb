' Task pane for building or editing a PowerPoint timeline on the active slide. UserControl_Loaded
' fills the drop-down lists. Each LoadTaskPane call then fills the controls from the slide's
' existing timeline, or, on first open, from saved defaults and any selected Project tasks. It
' also sets the legend and style options and the color pickers. Clicking the make button validates
' the inputs and deletes any timeline already on the slide. It builds a new one from the controls,
' converting inch values to points (times 72), then realigns dependent tasks, status line,
' swimlanes, z-order and legend. _firstTimeOpening is shared state that decides whether the
' one-time default loading still has to run.
Imports System.Windows
Imports System.Windows.Controls
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports FentaLin
Imports CyraVik.Common.TextServices
Imports CyraVik.WPF.Extended

Public Class TimelineToolsWPF
    Implements ITaskPane
#Region " Global Variables / Task Pane Interface"
    ''' <summary>
    ''' Created in UserControl_Loaded; the timeline-format selection handler uses it to change the
    ''' date pickers' display format to match the chosen scale.
    ''' </summary>
    Dim _ttUtilities As TimelineToolsUtilities
    ''' <summary>
    ''' Stays True until defaults are loaded once, which only happens when the slide has no
    ''' timeline. It is set False only in that path. Until then, each LoadTaskPane call repopulates
    ''' the grid-height list and resets its text.
    ''' </summary>
    Dim _firstTimeOpening As Boolean = True
    Dim _desiredComboBoxWidth As Double

    ''' <summary>
    ''' Runs when the control loads, before values are written into the combo boxes, so those boxes
    ''' already hold their list entries.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        _ttUtilities = New TimelineToolsUtilities
        PopulateComboBoxes()
    End Sub

    ''' <summary>
    ''' One margin list serves the left, right and top margins and also the increment height, so all
    ''' four offer the same choices.
    ''' </summary>
    Private Sub PopulateComboBoxes() Implements ITaskPane.PopulateComboBoxes
        ComboBoxPopulator.PopulateCBTimelineFormat(Me.cboTimelineFormat)
        ComboBoxPopulator.PopulateCBQuarterFormat(Me.cboQuarterFormat)
        ComboBoxPopulator.PopulateCBMonthFormat(Me.cboMonthFormat)
        ComboBoxPopulator.PopulateCBDayFormat(Me.cboDayFormat)
        ComboBoxPopulator.PopulateCBHourFormat(Me.cboHourFormat)
        ComboBoxPopulator.PopulateCBMargin(Me.cboLeftMargin)
        ComboBoxPopulator.PopulateCBMargin(Me.cboRightMargin)
        ComboBoxPopulator.PopulateCBMargin(Me.cboTopMargin)
        ComboBoxPopulator.PopulateCBMargin(Me.cboIncrementHeight)
        ComboBoxPopulator.PopulateCBFontSize(Me.cboFontSize)
    End Sub

    ''' <summary>
    ''' Fills every control from the saved timeline and legend defaults; it runs at most once, on
    ''' the first open onto a slide without a timeline. Start is today and finish twelve months
    ''' later.
    ''' </summary>
    Private Sub LoadDefaultSettings() Implements ITaskPane.LoadDefaultSettings
        With Globals.PresentationPro.Defaults.TimelineDefaults
            Me.dpTimelineStart.SelectedDate = Now
            Me.dpTimelineFinish.SelectedDate = Now.AddMonths(12)

            ' Defaults are written as they are, without the division by 72 that
            ' LoadExistingTimelineData applies to a saved timeline's values.
            Me.cboTimelineFormat.Text = .TimelineFormat
            Me.chkAddYears.IsChecked = .AddYearLabels

            Me.cboQuarterFormat.Text = .QuarterFormat
            Me.cboMonthFormat.Text = .MonthFormat
            Me.cboDayFormat.Text = .DayFormat
            Me.cboHourFormat.Text = .HourFormat

            ' The hour format is set as both Text and SelectedValue, while the other format boxes
            ' only get Text.
            Me.cboHourFormat.SelectedValue = .HourFormat

            Me.cboLeftMargin.Text = .LeftMargin
            Me.cboRightMargin.Text = .RightMargin
            Me.cboTopMargin.Text = .TopMargin
            Me.cboIncrementHeight.Text = .IncrementHeight

            Me.chkAddGrid.IsChecked = .AddVerticalGrid
            ' Defaults store colors as ARGB values, unlike a saved timeline, whose colors are read
            ' as RGB.
            Me.cpGridColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.GridColorARGB)

            Me.chkUseContrastingShades.IsChecked = .ContrastingShades
        End With

        ' Style defaults come from the legend defaults stored under the "Timeline" key. Each
        ' Boolean picks which of a pair of radio buttons is checked.
        With Globals.PresentationPro.Defaults.LegendDefaults("Timeline")
            If .GradientFill = True Then
                Me.radGradientFill.IsChecked = True
            Else
                Me.radSolidFill.IsChecked = True
            End If

            Me.cpFillColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.MainShapeARGB)

            If .IncludeOutline = True Then
                Me.radIncludeOutline.IsChecked = True
            Else
                Me.radNotOutline.IsChecked = True
            End If

            Me.cpOutlineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.OutlineColorARGB)
            Me.numOutlineWeight.Value = .OutlineWidth
            Me.chkAddBevel.IsChecked = .TopBevel
            Me.chkAddShadow.IsChecked = .shadow

            Me.cpFontColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.FontColorARGB)
            Me.cboFontSize.Text = .FontSize
            Me.chkFontBold.IsChecked = .FontBold
            Me.chkFontItalic.IsChecked = .FontItalic
            Me.chkFontUnderline.IsChecked = .FontUnderline
        End With
    End Sub

    ''' <summary>
    ''' Part of ITaskPane; this pane loads no background color, so the body is empty.
    ''' </summary>
    Public Sub LoadBackgroundColor() Implements ITaskPane.LoadBackgroundColor

    End Sub

    ''' <summary>
    ''' Order matters: the grid-height list must be filled before timeline data writes into it. The
    ''' legend options then decide whether the style tab shows, and the color pickers are loaded
    ''' last.
    ''' </summary>
    Public Sub LoadTaskPane() Implements ITaskPane.LoadTaskPane
        If _firstTimeOpening = True Then
            ComboBoxPopulator.PopulateCBGridHeight(Me.cboGridHeight)
            ' The default grid height may be a number or a text option such as "page height
            ' minus…". InputIsOkay accepts both forms.
            Me.cboGridHeight.Text = Globals.PresentationPro.Defaults.TimelineDefaults.VerticalGridHeight
        End If
        LoadExistingTimelineData()
        LoadShapeStyleOptions()
        LoadColorPickers()
    End Sub

    Private Sub LoadExistingTimelineData()
        ' Returns Nothing when the active slide has no timeline, which switches this pane into
        ' make mode instead of edit mode.
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(PPtUtilities.GetActivePPT, PPTUtilities.GetActiveSlideID)

        If existingTimeline IsNot Nothing Then
            With existingTimeline
                Me.cboTimelineFormat.Text = .TimelineFormat
                Me.dpTimelineStart.SelectedDate = .Start
                Me.dpTimelineFinish.SelectedDate = .Finish
                Me.chkAddYears.IsChecked = .HasYearLabels

                Me.cboQuarterFormat.Text = .QuarterFormat
                Me.cboMonthFormat.Text = .MonthFormat
                Me.cboDayFormat.Text = .DayFormat
                Me.cboHourFormat.Text = .HourFormat

                ' The timeline stores sizes in points, and dividing by 72 shows them in inches.
                ' For example, a 54-point margin shows as 0.75. Four decimals are kept so the
                ' later multiply-by-72 gives back nearly the same point value.
                Me.cboLeftMargin.Text = Math.Round(.LeftMargin / 72, 4)
                Me.cboRightMargin.Text = Math.Round(.RightMargin / 72, 4)
                Me.cboTopMargin.Text = Math.Round(.TopMargin / 72, 4)
                Me.cboIncrementHeight.Text = Math.Round(.IncrementHeight / 72, 4)

                Me.chkAddGrid.IsChecked = .HasVerticalGrid
                ' Grid height is rounded to one decimal only, so a 540-point grid shows as 7.5.
                Me.cboGridHeight.Text = Math.Round(.VerticalGridHeight / 72, 1)
                Me.cpGridColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.GridLineColorRGB)

                If .HasGradient = True Then
                    Me.radGradientFill.IsChecked = True
                Else
                    Me.radSolidFill.IsChecked = True
                End If

                Me.cpFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.FillColorRGB)

                If .HasOutline = True Then Me.radIncludeOutline.IsChecked = True Else Me.radNotOutline.IsChecked = True

                Me.cpOutlineColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.OutlineColorRGB)
                Me.numOutlineWeight.Value = .OutlineWeight
                Me.chkAddBevel.IsChecked = .HasBevel
                Me.chkAddShadow.IsChecked = .HasShadow

                Me.cpFontColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.FontColorRGB)
                Me.cboFontSize.Text = .FontSize
                Me.chkFontBold.IsChecked = .FontBold
                Me.chkFontItalic.IsChecked = .FontItalic
                Me.chkFontUnderline.IsChecked = .FontUnderline

                Me.chkUseContrastingShades.IsChecked = .HasContrastingShades
            End With


            ' The button label tells the user that clicking will replace the timeline already on
            ' the slide.
            Me.btnMake.Content = "Edit Timeline"
        Else
            ' Defaults load only on the first open. Later opens onto a slide without a timeline
            ' keep whatever the user last entered.
            If _firstTimeOpening = True Then
                LoadDefaultSettings()
                _firstTimeOpening = False
            End If


            ' With a Project file open, the dates span the selected tasks, from the earliest start
            ' to the latest finish. This overrides the default dates. Any error while reading them
            ' falls back to today through twelve months ahead.
            If MSPUtilities.ProjectIsOpen = True Then
                Try
                    Me.dpTimelineStart.SelectedDate = MSPUtilities.GetSelectedTasksMinStart("Start")
                    Me.dpTimelineFinish.SelectedDate = MSPUtilities.GetSelectedTasksMaxFinish("Finish")
                Catch ex As Exception
                    Me.dpTimelineStart.SelectedDate = Now
                    Me.dpTimelineFinish.SelectedDate = Now.AddMonths(12)
                End Try
            End If

            Me.btnMake.Content = "Make Timeline"
        End If

    End Sub

    ''' <summary>
    ''' If the slide already has a "Timeline" legend, the pane follows it by default. Checking
    ''' chkFollowLegend raises its Checked handler, which hides the style tab and the add-legend
    ''' box. Otherwise follow mode is turned off, which raises Unchecked and shows the style tab
    ''' again.
    ''' </summary>
    Private Sub LoadShapeStyleOptions()
        If Legend.DoesLegendExistOnSlide(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, "Timeline") = True Then
            Me.chkFollowLegend.Visibility = Visibility.Visible

            Me.chkFollowLegend.IsChecked = True
            Me.chkAddNewLegend.IsChecked = False
            Me.chkAddNewLegend.Visibility = Visibility.Collapsed
        Else
            Me.chkFollowLegend.IsChecked = False
            Me.chkFollowLegend.Visibility = Visibility.Collapsed

            Me.chkAddNewLegend.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Each of the four pickers is prepared through the same helper.
    ''' </summary>
    Public Sub LoadColorPickers() Implements ITaskPane.LoadColorPickers
        WPFHelper.LoadColorPicker(Me.cpOutlineColor)
        WPFHelper.LoadColorPicker(Me.cpFillColor)
        WPFHelper.LoadColorPicker(Me.cpGridColor)
        WPFHelper.LoadColorPicker(Me.cpFontColor)
    End Sub

#End Region 'Task Pane Functions

#Region " Timeline Tools Functions"

    ''' <summary>
    ''' Rebuilds the timeline on the selected slide from the current control values. All work is
    ''' skipped when validation fails or no slide can be read from the window selection.
    ''' </summary>
    Private Sub MakeTimeline()
        Dim curPresentation As PowerPoint.Presentation
        Dim timelineSlideID As Integer
        Dim newTimeline As Timeline
        Dim oldTimeline As Timeline = Nothing

        If InputIsOkay() = True Then
            curPresentation = Globals.PresentationPro.PPTApp.ActivePresentation
            Try
                ' Any failure reading the slide ID from the selection is treated as "no valid
                ' slide". The user is told, and nothing is changed.
                timelineSlideID = Globals.PresentationPro.PPTApp.ActiveWindow.Selection.SlideRange.SlideID
            Catch ex As Exception
                MsgBox("Please select a valid slide to make a timeline on.", MsgBoxStyle.Critical, "Presentation Professional")
                Exit Sub
            End Try

            ' Opens a new undo entry before any shape is deleted or created, so the whole rebuild
            ' can be undone in one step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            ' The old timeline is captured before DestroyTimeline removes it, so
            ' TimelineMovedOrChangedTimescale can later compare the old and new placement and
            ' scale.
            oldTimeline = Timeline.ReturnTimelineObject(curPresentation, timelineSlideID)
            Timeline.DestroyTimeline(curPresentation, timelineSlideID)

            Dim newTimelineStyles As ShapeStyles = CreateTimelineShapeStylesObject()

            ' Margin and height texts are multiplied by 72 to turn inches into points. This relies
            ' on InputIsOkay having checked they are numeric. Grid height is passed as raw text
            ' because it may be a "page height minus" option rather than a number.
            newTimeline = New Timeline(dpTimelineStart.SelectedDate, dpTimelineFinish.SelectedDate, cboLeftMargin.Text * 72, _
                                       cboRightMargin.Text * 72, cboTopMargin.Text * 72, cboIncrementHeight.Text * 72, _
                                       chkAddYears.IsChecked, cboTimelineFormat.Text, chkUseContrastingShades.IsChecked, _
                                       cboQuarterFormat.Text, cboMonthFormat.Text, cboDayFormat.Text, cboHourFormat.Text, chkAddGrid.IsChecked, _
                                       cboGridHeight.Text, Timeline.GetGridlineFrequencyFromString(Me.cboGridlineFrequency.Text), cpGridColor.CurrentColor.RGB, newTimelineStyles)
            newTimeline.CreateTimeline(curPresentation, timelineSlideID)

            newTimeline.SendTimelineIncrementShapesBack()

            ' Existing task shapes are only offered realignment when there are some and the
            ' timeline moved or changed scale. Otherwise they are left where they are without
            ' asking.
            If Task.TaskShapesExistOnSlide(curPresentation, timelineSlideID) = True Then
                If Timeline.TimelineMovedOrChangedTimescale(oldTimeline, newTimeline) = True Then
                    If MsgBox("Would you like to update the existing task shapes to the timeline?", vbYesNo + vbQuestion, "BRASATEC Presentation Professional") = MsgBoxResult.Yes Then
                        Task.UpdateAllTaskShapesToTimeline(newTimeline)
                    End If
                End If
            End If

            ' Status line and swimlanes are redrawn after the new timeline exists, and swimlanes
            ' are sent to the back.
            StatusLine.ReDrawStatusLine(curPresentation, timelineSlideID)
            Swimlane.ResetSwimlanes(curPresentation, timelineSlideID)
            Swimlane.SendSwimlanesToBack(curPresentation, timelineSlideID)

            Try
                ' Sending the increment shapes to the back after the swimlanes puts them behind
                ' the swimlanes. Any error here is ignored, so a missing increment range does not
                ' stop the rest of the rebuild.
                Timeline.GetTimelineIncrementShapeRange(curPresentation, timelineSlideID).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
            Catch ex As Exception
            End Try

            ' The new legend uses the same styles as the timeline. LoadShapeStyleOptions then
            ' finds it and switches the pane into follow-legend mode.
            If Me.chkAddNewLegend.IsChecked = True Then
                Legend.AddLegend("Timeline", "Rectangle", newTimelineStyles)
                LoadShapeStyleOptions()
                Me.chkFollowLegend.IsChecked = True
            End If
            Me.btnMake.Content = "Edit Timeline"
        End If
    End Sub

    ''' <summary>
    ''' Runs every check rather than stopping at the first failure. All problems are gathered into
    ''' one message box, and False is returned if any check failed.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim inputOkay As Boolean = True
        Dim errorCount As Integer = 0
        Dim errors As String = "Invalid input detected. Please correct the following:" & vbNewLine

        If IsDate(dpTimelineStart.SelectedDate) = False Then inputOkay = False : errors &= vbNewLine & "Timeline start is not a valid date." : errorCount += 1
        If IsDate(dpTimelineFinish.SelectedDate) = False Then inputOkay = False : errors &= vbNewLine & "Timeline finish is not a valid date." : errorCount += 1
        ' If either date is empty, this comparison gives Nothing, which the If treats as False. So
        ' only the IsDate checks above report missing dates.
        If dpTimelineFinish.SelectedDate < dpTimelineStart.SelectedDate Then inputOkay = False : errors &= vbNewLine & "Timeline finish date cannot be before the timeline start date." : errorCount += 1

        ' Uses Or, not OrElse, so all three margins are tested, but any number of bad margins adds
        ' a single message.
        If IsNumeric(cboLeftMargin.Text) = False Or IsNumeric(cboRightMargin.Text) = False Or IsNumeric(cboTopMargin.Text) = False Then _
            inputOkay = False : errors &= vbNewLine & "All margins must be numeric." : errorCount += 1
        If IsNumeric(cboIncrementHeight.Text) = False Then inputOkay = False : errors &= vbNewLine & "Increment height must be numeric." : errorCount += 1

        ' Grid height is only checked when the vertical grid is on. A non-numeric value passes if
        ' it contains "page height minus", in any letter case.
        If Me.chkAddGrid.IsChecked = True Then
            If IsNumeric(Me.cboGridHeight.Text) = False Then
                If Me.cboGridHeight.Text.ToLower.Contains("page height minus") = False Then
                    inputOkay = False : errors &= vbNewLine & "Grid height is not a valid option." : errorCount += 1
                End If
            Else

                ' A numeric grid height must be from 2 inches up to the slide height in inches.
                ' For a 540-point slide that limit is 7.5, so 8 is rejected and 7.5 passes.
                If CDbl(Me.cboGridHeight.Text) < 2 Then
                    inputOkay = False : errors &= vbNewLine & "Grid height is too small." : errorCount += 1
                End If

                If CDbl(Me.cboGridHeight.Text) > (PPTUtilities.GetActivePpt.PageSetup.SlideHeight / 72) Then
                    inputOkay = False : errors &= vbNewLine & "Grid height is too big." : errorCount += 1
                End If
            End If
        End If

        If Not IsNumeric(Me.cboFontSize.Text) Then inputOkay = False : errors &= vbNewLine & "Font size must be numeric." : errorCount += 1
        If errorCount > 0 Then MsgBox(errors, MsgBoxStyle.Critical, "Presentation Professional")
        Return inputOkay
    End Function

    ''' <summary>
    ''' In follow mode the styles are copied from the slide's "Timeline" legend shape. If that shape
    ''' can't be found, or follow mode is off, the styles are built from the pane's controls
    ''' instead.
    ''' </summary>
    Private Function CreateTimelineShapeStylesObject() As ShapeStyles
        Dim tlStyles As ShapeStyles

        If Me.chkFollowLegend.IsChecked = True Then
            Dim legendShape As PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, "Timeline")
            If legendShape IsNot Nothing Then
                tlStyles = New ShapeStyles(legendShape)
            Else
                tlStyles = CreateInputtedTimelineShapeStyles()
            End If
        Else
            tlStyles = CreateInputtedTimelineShapeStyles()
        End If

        Return tlStyles
    End Function

    ''' <summary>
    ''' Builds styles from the style tab: a rectangle with centered text, and fill, outline, bevel,
    ''' shadow and font taken from the controls.
    ''' </summary>
    Private Function CreateInputtedTimelineShapeStyles() As ShapeStyles
        Return New ShapeStyles("Rectangle", Me.radGradientFill.IsChecked, 0, Me.cpFillColor.CurrentColor.RGB, _
                               0, Me.radIncludeOutline.IsChecked, Me.cpOutlineColor.CurrentColor.RGB, Me.numOutlineWeight.Value, _
                               Me.chkAddBevel.IsChecked, Me.chkAddShadow.IsChecked, Me.cpFontColor.CurrentColor.RGB, Me.cboFontSize.Text, _
                               "Center", Me.chkFontBold.IsChecked, Me.chkFontItalic.IsChecked, Me.chkFontUnderline.IsChecked)
    End Function

    ''' <summary>
    ''' When the scale changes, this resets the date pickers' format and shows only the label-format
    ''' boxes that scale uses. It then rebuilds the gridline-frequency list. "Yearly" hides the
    ''' margins section and the year-label box but leaves the format boxes as they were.
    ''' </summary>
    Private Sub CboTimelineFormat_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboTimelineFormat.SelectionChanged
        _ttUtilities.ChangeDateFormat(Me.cboTimelineFormat.SelectedItem.ToString, dpTimelineStart, dpTimelineFinish)

        Select Case Me.cboTimelineFormat.SelectedItem.ToString
            Case "Yearly"
                Me.tviMarginsAndHeight.Visibility = Visibility.Collapsed
                Me.chkAddYears.Visibility = Visibility.Collapsed
            Case "Quarterly"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.txtQuarterFormat.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Visible
                Me.txtMonthFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Collapsed
                Me.txtDayFormat.Visibility = Visibility.Collapsed
                Me.cboDayFormat.Visibility = Visibility.Collapsed
                Me.txtHourFormat.Visibility = Visibility.Collapsed
                Me.cboHourFormat.Visibility = Visibility.Collapsed
            Case "Quarterly & Monthly"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.txtQuarterFormat.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Visible
                Me.cboMonthFormat.Visibility = Visibility.Visible
                Me.txtMonthFormat.Visibility = Visibility.Visible
                Me.cboDayFormat.Visibility = Visibility.Collapsed
                Me.txtDayFormat.Visibility = Visibility.Collapsed
                Me.cboHourFormat.Visibility = Visibility.Collapsed
                Me.txtHourFormat.Visibility = Visibility.Collapsed
            Case "Monthly"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Collapsed
                Me.txtQuarterFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Visible
                Me.txtMonthFormat.Visibility = Visibility.Visible
                Me.cboDayFormat.Visibility = Visibility.Collapsed
                Me.txtDayFormat.Visibility = Visibility.Collapsed
                Me.cboHourFormat.Visibility = Visibility.Collapsed
                Me.txtHourFormat.Visibility = Visibility.Collapsed
            Case "Monthly & Daily"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Collapsed
                Me.txtQuarterFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Visible
                Me.txtMonthFormat.Visibility = Visibility.Visible
                Me.cboDayFormat.Visibility = Visibility.Visible
                Me.txtDayFormat.Visibility = Visibility.Visible
                Me.cboHourFormat.Visibility = Visibility.Collapsed
                Me.txtHourFormat.Visibility = Visibility.Collapsed
            Case "Daily"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Collapsed
                Me.txtQuarterFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Collapsed
                Me.txtMonthFormat.Visibility = Visibility.Collapsed
                Me.cboDayFormat.Visibility = Visibility.Visible
                Me.txtDayFormat.Visibility = Visibility.Visible
                Me.cboHourFormat.Visibility = Visibility.Collapsed
                Me.txtHourFormat.Visibility = Visibility.Collapsed
            Case "Daily & Hourly"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Collapsed
                Me.txtQuarterFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Collapsed
                Me.txtMonthFormat.Visibility = Visibility.Collapsed
                Me.cboDayFormat.Visibility = Visibility.Visible
                Me.txtDayFormat.Visibility = Visibility.Visible
                Me.cboHourFormat.Visibility = Visibility.Visible
                Me.txtHourFormat.Visibility = Visibility.Visible
            Case "Hourly"
                Me.chkAddYears.Visibility = Visibility.Visible
                Me.tviMarginsAndHeight.Visibility = Visibility.Visible
                Me.cboQuarterFormat.Visibility = Visibility.Collapsed
                Me.txtQuarterFormat.Visibility = Visibility.Collapsed
                Me.cboMonthFormat.Visibility = Visibility.Collapsed
                Me.txtMonthFormat.Visibility = Visibility.Collapsed
                Me.cboDayFormat.Visibility = Visibility.Collapsed
                Me.txtDayFormat.Visibility = Visibility.Collapsed
                Me.cboHourFormat.Visibility = Visibility.Visible
                Me.txtHourFormat.Visibility = Visibility.Visible
        End Select

        ' The frequency list depends on the scale. The saved default frequency is selected when it
        ' is in the new list; otherwise the first entry is selected.
        ComboBoxPopulator.PopulateGridlineFrequency(Me.cboGridlineFrequency, Timeline.GetTimelineFormatFromString(Me.cboTimelineFormat.SelectedValue.ToString))
        If Timeline.IsSavedGridlineFrequencyInList(Me.cboGridlineFrequency) = True Then
            Me.cboGridlineFrequency.Text = Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency.DescriptionAttr
        Else
            Me.cboGridlineFrequency.Text = Me.cboGridlineFrequency.Items(0)
        End If
    End Sub

    ''' <summary>
    ''' While the timeline follows a legend, its own style controls and the add-legend option have
    ''' no effect, so they are hidden.
    ''' </summary>
    Private Sub ChkFollowLegend_Checked(sender As Object, e As RoutedEventArgs) Handles chkFollowLegend.Checked
        Me.tabShapeStyleOptions.Visibility = Visibility.Collapsed
        Me.chkAddNewLegend.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Leaving follow mode brings back the style tab and the option to add a new legend.
    ''' </summary>
    Private Sub ChkFollowLegend_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkFollowLegend.Unchecked
        Me.tabShapeStyleOptions.Visibility = Visibility.Visible
        Me.chkAddNewLegend.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' The button both makes and edits, because MakeTimeline always replaces any existing timeline
    ''' on the slide.
    ''' </summary>
    Private Sub BtnMake_Click(sender As Object, e As RoutedEventArgs) Handles btnMake.Click
        MakeTimeline()
    End Sub

    ''' <summary>
    ''' Shows the grid options while the grid is on. Any exception from the visibility change is
    ''' swallowed, so toggling the checkbox never raises an error.
    ''' </summary>
    Private Sub ChkAddGrid_Checked(sender As Object, e As RoutedEventArgs) Handles chkAddGrid.Checked
        Try
            gridVerticalGridOptions.Visibility = Visibility.Visible
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides the grid options when the grid is off. Errors are ignored, as in the Checked handler.
    ''' </summary>
    Private Sub ChkAddGrid_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkAddGrid.Unchecked
        Try
            gridVerticalGridOptions.Visibility = Visibility.Collapsed
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With no outline, the outline color and weight controls are hidden. Errors are ignored.
    ''' </summary>
    Private Sub RadNotOutline_Checked(sender As Object, e As RoutedEventArgs) Handles radNotOutline.Checked
        Try
            gridOutlineOptions.Visibility = Visibility.Collapsed
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the outline color and weight controls when an outline is chosen. Errors are ignored.
    ''' </summary>
    Private Sub RadIncludeOutline_Checked(sender As Object, e As RoutedEventArgs) Handles radIncludeOutline.Checked
        Try
            gridOutlineOptions.Visibility = Visibility.Visible
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Timeline Tools Functions

End Class
