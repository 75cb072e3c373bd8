' Builds PowerPoint task shapes on the active slide, either creating a new one or rebuilding an
' existing one, using dates typed into the pane or Microsoft Project tasks picked by unique ID. On
' load the combos are filled and saved defaults applied. LoadTaskPane then sets the date picker
' formats, reads an existing task's shape, gantt line, progress bar and reference shapes back into
' the controls and into the shared AdvancedTaskOptions field, and checks for a legend. The Make
' button validates input, builds a ShapeStyles object, and makes or edits the main shape inside
' one undo entry. It then adds date labels, gantt formatting, progress bar, reference shapes and
' an optional legend, in that order. Project links are kept as comma-separated key:value pairs in
' the shapes' alternative text.
Imports System.Globalization
Imports CyraVik.Common.Extensions
Imports System.Windows.Controls
Imports System.Windows
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint


Public Class TaskToolsWPF
    Implements ITaskPane

    ''' <summary>
    ''' Backing field for ExistingTask. Nothing selects the create path in the UI labels, MakeTask
    ''' and the builders, while a shape selects the edit path. EditExistingTask overwrites it with
    ''' the shape found again by task ID after rebuilding, so a later edit in the same pane acts on
    ''' the rebuilt group.
    ''' </summary>
    Private _existingTask As PowerPoint.Shape
    ''' <summary>
    ''' Enter the existing task shape here. This property can also be used to determine if the user is editing an existing task.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExistingTask As PowerPoint.Shape
        Get
            Return _existingTask
        End Get
        Set(ByVal value As PowerPoint.Shape)
            _existingTask = value
        End Set
    End Property


    ''' <summary>
    ''' Shared advanced options: progress bar, reference tasks and reference milestones. It is
    ''' created in UserControl_Loaded, filled by LoadExistingTaskData and replaced wholesale when
    ''' either advanced options dialog closes. The make path reads it, and ReturnMSPLinkedShape also
    ''' writes the progress bar percentage into it.
    ''' </summary>
    Private _advOps As AdvancedTaskOptions
    ''' <summary>
    ''' Guards CheckIfMSProjectIsOpen so the full shape style list and the "Rectangle" choice are
    ''' applied only the first time an open project is detected, not on every call.
    ''' </summary>
    Private _firstTimeOpening As Boolean = True


#Region "Design Options"

    ''' <summary>
    ''' The order here matters. The combos are filled before LoadDefaultSettings sets their Text,
    ''' and the date checkboxes get their defaults before DisplayDateFormatOptions reads them. The
    ''' options object is created last; LoadExistingTaskData writes into _advOps, so it depends on
    ''' this having run.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        ' A fixed US pattern is tried first. If the picker rejects it, the culture's short date
        ' and time patterns are joined with a space. GetDatePickerFormats sets both pickers again
        ' later from the culture and the slide's timeline.
        Try
            dpStart.DateFormat = "MM-dd-yyyy hh:mm tt"
            dpFinish.DateFormat = "MM-dd-yyyy hh:mm tt"
        Catch ex As Exception
            With CultureInfo.CurrentCulture.DateTimeFormat
                dpStart.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
                dpFinish.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
            End With
        End Try

        radManualEntry.IsChecked = True
        PopulateComboBoxes()
        LoadDefaultSettings()
        DisplayDateFormatOptions()
        _advOps = New AdvancedTaskOptions()

    End Sub

    ''' <summary>
    ''' Fills every combo from ComboBoxPopulator. The same Project text-field list feeds both the
    ''' display text combo and the additional gantt text combo.
    ''' </summary>
    Private Sub PopulateComboBoxes() Implements ITaskPane.PopulateComboBoxes
        ComboBoxPopulator.PopulateCBTaskType(cboTaskType)
        ComboBoxPopulator.PopulateCBTextAlignment(cboTextAlignment)
        ComboBoxPopulator.PopulateCBLineStyle(cboGanttLineStyle)
        ComboBoxPopulator.PopulateMSPTaskTypeFields(cboMSPCodeField)
        ComboBoxPopulator.PopulateTaskandMilestoneDateFields(cboMSPDateFields)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboMSPDisplayTextField)
        ComboBoxPopulator.PopulateDateFormatShort(cboDisplayDateFormat)
        ComboBoxPopulator.PopulateCBFontSize(cboFontSize)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(cboAdditionGanttTextMSPField)
    End Sub

    ''' <summary>
    ''' Copies the saved task defaults into the controls. The date field pair always starts as
    ''' "Start/Finish" and the extra gantt text field as "Duration", whatever the saved defaults
    ''' say. The extra gantt text option always starts unticked.
    ''' </summary>
    Private Sub LoadDefaultSettings() Implements ITaskPane.LoadDefaultSettings

        Dim sets = Globals.PresentationPro.Defaults.TaskDefaults
        cboTaskType.Text = sets.TaskType
        cboMSPDateFields.Text = "Start/Finish"
        cboTextAlignment.Text = sets.TextAlignment
        cboMSPCodeField.Text = Globals.PresentationPro.Defaults.MSPImportDefaults.FieldToCodeShapes

        ' The two radio buttons form a pair, so a False DisplayGantt default selects the waterfall
        ' display.
        If sets.DisplayGantt Then
            radDisplayGantt.IsChecked = True
        Else
            radDisplayWaterfall.IsChecked = True
        End If

        cboGanttLineStyle.Text = sets.GanttLineStyle
        ' Colors are stored as ARGB in the defaults and converted to the picker's color type here.
        ' Colors read from existing shapes use the RGB converter instead.
        cpGanttLineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(sets.GanttLineColorARGB)
        numGanttLineWeight.Value = sets.GanttLineWidth
        chkAddAddtionalGanttText.IsChecked = False
        cboAdditionGanttTextMSPField.Text = "Duration"
        numTopMargin.Value = sets.TopMargin
        numShapeHeight.Value = sets.TaskHeight
        chkStartDateLeft.IsChecked = sets.DisplayStartLeft
        chkStartDateRight.IsChecked = sets.DisplayStartRight
        chkFinishDateLeft.IsChecked = sets.DisplayFinishLeft
        chkFinishDateRight.IsChecked = sets.DisplayFinishRight
        cboDisplayDateFormat.Text = sets.ShortDateFormat

        Dim mspSets = Globals.PresentationPro.Defaults.MSPImportDefaults
        cboMSPCodeField.Text = mspSets.FieldToCodeShapes
        cboMSPDisplayTextField.Text = mspSets.TaskDisplayText


    End Sub

    Public Sub LoadBackgroundColor() Implements ITaskPane.LoadBackgroundColor

    End Sub

    ''' <summary>
    ''' Shows the date format label and combo only while at least one of the four date label
    ''' checkboxes is ticked. For example, ticking start-left alone shows them, and unticking it
    ''' with no other box ticked collapses both. IsChecked is nullable, and a Nothing value does not
    ''' compare as True.
    ''' </summary>
    Private Sub DisplayDateFormatOptions()
        Dim chkStartLeft = chkStartDateLeft.IsChecked
        Dim chkStartRIGHT = chkStartDateRight.IsChecked
        Dim chkFinishLeft = chkFinishDateLeft.IsChecked
        Dim chkFinishRight = chkFinishDateRight.IsChecked

        If chkStartLeft = True OrElse chkStartRIGHT = True OrElse chkFinishLeft = True OrElse chkFinishRight = True Then
            lblDisplayDateFormat.Visibility = Windows.Visibility.Visible
            cboDisplayDateFormat.Visibility = Windows.Visibility.Visible
        Else
            lblDisplayDateFormat.Visibility = Windows.Visibility.Collapsed
            cboDisplayDateFormat.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub


    ''' <summary>
    ''' Runs when the pane is shown. The color pickers are loaded before AdjustUIForExistingTask
    ''' sets their colors from the shape, and the date formats are set before dates are filled.
    ''' CheckForLegend runs last because it reads the task type that LoadExistingTaskData may just
    ''' have set, and it may overwrite the style controls with the legend's.
    ''' </summary>
    Public Sub LoadTaskPane() Implements ITaskPane.LoadTaskPane
        LoadColorPickers()
        GetDatePickerFormats()
        AdjustUIForExistingTask()
        CheckForLegend()
    End Sub

    ''' <summary>
    ''' With an existing task, the controls are filled from it and the top margin controls are
    ''' hidden, because EditExistingTask resizes the main shape from the height field and takes no
    ''' margin. A new task starts at the current time and finishes one month later.
    ''' </summary>
    Private Sub AdjustUIForExistingTask()
        If _existingTask IsNot Nothing Then
            LoadExistingTaskData()
            btnMake.Content = "Edit Task"

            lblTopMargin.Visibility = Windows.Visibility.Collapsed
            numTopMargin.Visibility = Windows.Visibility.Collapsed
            lblMarginAndHeightDisclaimer.Text = "(Height is in inches)"
            tviMarginAndHeight.Header = "Height"
        Else
            dpStart.SelectedDate = Now
            dpFinish.SelectedDate = Now.AddMonths(1)
            btnMake.Content = "Make Task"
            lblTopMargin.Visibility = Windows.Visibility.Visible
            numTopMargin.Visibility = Windows.Visibility.Visible
            lblMarginAndHeightDisclaimer.Text = "(All margin and height are in inches)"
            tviMarginAndHeight.Header = "Margin & Height"
        End If
    End Sub

    ''' <summary>
    ''' Each of the six pickers is prepared by WPFHelper before any code assigns its CurrentColor.
    ''' </summary>
    Public Sub LoadColorPickers() Implements ITaskPane.LoadColorPickers
        WPFHelper.LoadColorPicker(cpGanttLineColor)
        WPFHelper.LoadColorPicker(cpLeftShapeFillColor)
        WPFHelper.LoadColorPicker(cpMainShapeFillColor)
        WPFHelper.LoadColorPicker(cpRightShapeFillColor)
        WPFHelper.LoadColorPicker(cpOutlineColor)
        WPFHelper.LoadColorPicker(cpFontColor)

    End Sub

    ''' <summary>
    ''' Switches the style controls to the legend defaults saved for the chosen task type. A
    ''' milestone has no start date, so its start picker and label collapse. If reading the defaults
    ''' fails partway, the style combo falls back to its first entry, and controls reached before
    ''' the failure keep their new values.
    ''' </summary>
    Private Sub LoadTaskShapeStyles()

        If cboTaskType.Text.ToLower = "milestone" Then
            lblTaskStartDate.Visibility = Windows.Visibility.Collapsed
            dpStart.Visibility = Windows.Visibility.Collapsed
        Else
            lblTaskStartDate.Visibility = Windows.Visibility.Visible
            dpStart.Visibility = Windows.Visibility.Visible
        End If

        ' Defaults are indexed by the task type text. The style list is refilled for that type
        ' before its default style name is chosen from it.
        Dim legendDefaults As LegendDefaultSettings = Globals.PresentationPro.Defaults(cboTaskType.Text)
        ComboBoxPopulator.PopulateLegendShapeStyles(cboShapeStyle, cboTaskType.Text)

        Try
            cboShapeStyle.Text = legendDefaults.LegendShapeStyle
            If legendDefaults.GradientFill = True Then
                radGradientFill.IsChecked = True
            Else
                radSolidFill.IsChecked = True
            End If
            cpLeftShapeFillColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(legendDefaults.LeftShapeARGB)
            cpMainShapeFillColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(legendDefaults.MainShapeARGB)
            cpRightShapeFillColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(legendDefaults.RightShapeARGB)
            If legendDefaults.IncludeOutline = True Then
                radIncludeOutline.IsChecked = True
            Else
                radNotOutline.IsChecked = True
            End If
            cpOutlineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(legendDefaults.OutlineColorARGB)
            numOutlineWeight.Value = legendDefaults.OutlineWidth
            chkAddBevel.IsChecked = legendDefaults.TopBevel
            chkAddShadow.IsChecked = legendDefaults.shadow
            cpFontColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(legendDefaults.FontColorARGB)
            cboFontSize.Text = legendDefaults.FontSize
            chkFontBold.IsChecked = legendDefaults.FontBold
            chkFontItalic.IsChecked = legendDefaults.FontItalic
            chkFontUnderline.IsChecked = legendDefaults.FontUnderline

        Catch ex As Exception
            cboShapeStyle.Text = cboShapeStyle.Items(0).ToString
        End Try

    End Sub

    ''' <summary>
    ''' When Project is running, this switches to linked mode, lists the open project files and
    ''' selects the active one. Otherwise manual entry is selected.
    ''' </summary>
    Private Sub CheckIfMSProjectIsOpen()
        If MSPUtilities.ProjectIsOpen Then
            radMSPLink.IsChecked = True
            ComboBoxPopulator.PopulateOpenMSProjectFileNames(cboMSProjectFileNames)
            cboMSProjectFileNames.Text = MSPUtilities.GetActiveProjectFileName
            If _firstTimeOpening = True Then
                ComboBoxPopulator.PopulateAllShapeStyles(cboShapeStyle)
                cboShapeStyle.Text = "Rectangle"
                _firstTimeOpening = False
            End If
        Else
            radManualEntry.IsChecked = True
        End If
    End Sub

    ''' <summary>
    ''' Looks for a legend for the selected task type on the active slide. If one exists, its styles
    ''' are copied into the style controls and follow-legend is shown and ticked. When that tick is
    ''' a change, ChkFollowLegend_Checked hides the style tab and the add-legend box. Without a
    ''' legend, the box is hidden and cleared so CreateShapeStylesObject takes the form's controls.
    ''' </summary>
    Private Sub CheckForLegend()

        If Legend.DoesLegendExistOnSlide(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, cboTaskType.SelectedValue.ToString) = True Then
            PopulateLegendStyleOptions()
            chkFollowLegend.IsChecked = True
            chkFollowLegend.Visibility = Windows.Visibility.Visible
        Else
            chkFollowLegend.Visibility = Windows.Visibility.Collapsed
            chkFollowLegend.IsChecked = False
        End If

    End Sub

    ''' <summary>
    ''' Copies fill, gradient, outline, bevel and shadow from the legend shape. The outline color
    ''' and weight are taken only when the legend shape has an outline, and font settings are not
    ''' copied. A missing legend shape leaves the controls unchanged.
    ''' </summary>
    Private Sub PopulateLegendStyleOptions()
        Dim shp As PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, cboTaskType.Text)

        If shp IsNot Nothing Then
            Dim shpStyles As New ShapeStyles(shp)
            cboShapeStyle.Text = shpStyles.ShapeStyle
            If shpStyles.HasGradient = True Then
                radGradientFill.IsChecked = True
            Else
                radSolidFill.IsChecked = True
            End If

            cpLeftShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(shpStyles.LeftShapeFillColorRGB)
            cpMainShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(shpStyles.FillColorRGB)
            cpRightShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(shpStyles.RightShapeFillColorRGB)
            If shpStyles.HasOutline = True Then
                radIncludeOutline.IsChecked = True
                cpOutlineColor.CurrentColor = ColorUtilities.RGBtoSSIColor(shpStyles.OutlineColorRGB)
                numOutlineWeight.Value = shpStyles.ShapeOutlineWeight
            Else
                radNotOutline.IsChecked = True
            End If
            chkAddBevel.IsChecked = shpStyles.TopBevel
            chkAddShadow.IsChecked = shpStyles.Shadow

        End If

    End Sub

    ''' <summary>
    ''' Reads an existing task group back into the form. It loads type, text, Project link fields,
    ''' alignment, gantt or waterfall display, height in inches, date labels and format, progress
    ''' bar, reference shapes and, last, the shape styles. Type, text and date labels come from the
    ''' main shape or gantt text box. Reference shape settings go into _advOps for the advanced
    ''' options dialog.
    ''' </summary>
    Private Sub LoadExistingTaskData()
        Dim i As Integer
        'Show the existing settings of the selected task from the Task Settings section of the wpf.
        Dim shp = Task.GetGroupedTaskMainShape(_existingTask)

        'get the gantt text box (if it exists) so the date checkboxes can be set from its labels
        Dim ganttTextBoxShp As PowerPoint.Shape = Nothing
        Dim refConnector As PowerPoint.Shape = Nothing
        Dim aryRefTasks() As PowerPoint.Shape = Nothing
        Dim shpStyle As New ShapeStyles(_existingTask)

        ganttTextBoxShp = Task.GetGanttTaskTextBox(_existingTask)

        ' A task with no separate gantt text box carries its date label settings on the main
        ' shape, so that shape is read instead.
        If ganttTextBoxShp Is Nothing Then ganttTextBoxShp = shp

        cboTaskType.Text = Task.GetTaskShapePrimaryType(shp)
        txtTaskText.Text = Task.GetTaskMainText(shp)
        cboMSPDateFields.Text = Task.GetTaskShapeMSPDateFields(shp)

        PopulateExistingTaskMSPFields()
        cboTextAlignment.Text = TextTools.GetShapeTextAlignment(_existingTask)

        ' The gantt line style and color are optional reads. Any failure leaves the values set by
        ' LoadDefaultSettings.
        If Task.TaskIsFormattedGantt(_existingTask) = True Then
            radDisplayGantt.IsChecked = True
            Try
                cboGanttLineStyle.Text = GanttFormatter.GetGanttLineDashStyle(Task.GetTaskGanttLineShp(_existingTask))
                cpGanttLineColor.CurrentColor = ColorUtilities.RGBtoSSIColor(Task.GetTaskGanttLineShp(_existingTask).Line.ForeColor.RGB)
            Catch ex As Exception

            End Try
        Else
            radDisplayWaterfall.IsChecked = True
        End If

        ' Heights are stored in points and shown in inches, at 72 points per inch. For a group,
        ' the tallest member sets the value: members of 30 and 36 points give 36 / 72 = 0.5.
        If Extentions.HasGroupedItems(_existingTask) = True Then
            Dim shapeHeight As Single = Extentions.ToList(_existingTask.GroupItems).Max(Function(s) s.Height)
            numShapeHeight.Value = Math.Round(shapeHeight / 72, 2)
            'In case main text is grouped with the shape (i.e. The ID number shape then the main text shape for WBS tasks)
        Else
            numShapeHeight.Value = Math.Round(shp.Height / 72, 2)
        End If

        ' Only one date label per side is recorded, and a recognized value ticks the matching box.
        ' Ticking one box unticks its partner through ControlDisplayDateCheckboxes. An
        ' unrecognized value leaves both boxes as the defaults set them.
        Select Case Task.GetTaskLeftDisplayDate(ganttTextBoxShp).ToLower
            Case "start date left"
                chkStartDateLeft.IsChecked = True
            Case "finish date left"
                chkFinishDateLeft.IsChecked = True
            Case "no date left"
                chkFinishDateLeft.IsChecked = False
                chkStartDateLeft.IsChecked = False
        End Select

        Select Case Task.GetTaskRightDisplayDate(ganttTextBoxShp).ToLower
            Case "finish date right"
                chkFinishDateRight.IsChecked = True
            Case "start date right"
                chkStartDateRight.IsChecked = True
            Case "no date right"
                chkStartDateRight.IsChecked = False
                chkFinishDateRight.IsChecked = False
        End Select

        cboDisplayDateFormat.Text = Task.GetTaskDisplayDateFormat(ganttTextBoxShp)
        Dim prgbr = ProgressBar.GetTaskProgressBarShape(_existingTask)
        ' When a bar exists, SetProgressBarAdvancedOptionsOnLoad copies its settings into _advOps.
        ' The percentage is read separately here, because that method does not set PctComplete.
        If prgbr Is Nothing Then
            _advOps.HasProgressBar = False
        Else
            SetProgressBarAdvancedOptionsOnLoad(_existingTask)
            _advOps.PctComplete = ProgressBar.GetProgressBarPctComplete(prgbr)
        End If

        aryRefTasks = Task.GetTaskReferenceShapes(_existingTask)
        If aryRefTasks IsNot Nothing Then
            Dim ub As Integer = UBound(aryRefTasks)
            For i = 0 To ub
                Try
                    ' The connector looked up is the one named "BRASATEC Task Shape,<task ID>,
                    ' Reference Connector,<Id of reference shape i>". That result sets the
                    ' connector flag for this reference milestone. A missing name throws and
                    ' leaves refConnector as Nothing.
                    refConnector = PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes("BRASATEC Task Shape," & Task.GetTaskShapeID(_existingTask) & ",Reference Connector," & aryRefTasks(i).Id)
                Catch ex As Exception
                    ' The variable is reused across iterations, so it is cleared on failure.
                    ' Otherwise a connector found for an earlier reference shape would mark a
                    ' later one as connected.
                    refConnector = Nothing
                End Try

                ' Type names are compared in lower case, and a reference shape of any other type
                ' is ignored.
                Select Case Task.GetTaskShapePrimaryType(aryRefTasks(i)).ToLower
                    Case "baseline reference task"
                        _advOps.HasBaselineRefTask = True
                        _advOps.BaselineRefTaskShapeStyle = Task.GetTaskShapeStyle(aryRefTasks(i))
                        ' Relative size is the reference height as a percentage of the whole task
                        ' group's height. For example, a 15 point reference on a 30 point group
                        ' gives 15 / 30 * 100 = 50.
                        _advOps.BaselineRefTaskRelativeSizePercentage = (aryRefTasks(i).Height / _existingTask.Height) * 100
                        _advOps.BaselineRefTaskShapeColorRGB = aryRefTasks(i).Fill.ForeColor.RGB
                        _advOps.BaselineRefTaskText = aryRefTasks(i).TextFrame.TextRange.Text
                        _advOps.BaselineRefTaskTextAlignment = TextTools.GetShapeTextAlignment(aryRefTasks(i))
                    Case "other reference task"
                        _advOps.HasOtherRefTask = True
                        _advOps.OtherRefTaskShapeStyle = Task.GetTaskShapeStyle(aryRefTasks(i))
                        _advOps.OtherRefTaskStartField = Task.GetRefTaskShapeMSPStartField(aryRefTasks(i))
                        _advOps.OtherRefTaskFinishField = Task.GetRefTaskShapeMSPFinishField(aryRefTasks(i))
                        _advOps.OtherRefTaskRelativeSizePercentage = (aryRefTasks(i).Height / _existingTask.Height) * 100
                        _advOps.OtherRefTaskShapeColorRGB = aryRefTasks(i).Fill.ForeColor.RGB
                        _advOps.OtherRefTaskText = aryRefTasks(i).TextFrame.TextRange.Text
                        _advOps.OtherRefTaskTextAlignment = TextTools.GetShapeTextAlignment(aryRefTasks(i))
                    Case "baseline reference milestone"
                        _advOps.HasBaselineRefMilestone = True
                        _advOps.BaselineRefMSShapeStyle = Task.GetTaskShapeStyle(aryRefTasks(i))
                        _advOps.BaselineRefMSRelativeSizePercentage = (aryRefTasks(i).Height / _existingTask.Height) * 100
                        _advOps.BaselineRefMSShapeColorRGB = aryRefTasks(i).Fill.ForeColor.RGB
                        _advOps.BaselineRefMSText = aryRefTasks(i).TextFrame.TextRange.Text
                        _advOps.BaselineRefMSTextAlignment = TextTools.GetShapeTextAlignment(aryRefTasks(i))

                        If refConnector IsNot Nothing Then _advOps.HasBaselineRefMSConnector = True Else _advOps.HasBaselineRefMSConnector = False
                    Case "deadline reference milestone"
                        _advOps.HasDeadlineRefMilestone = True
                        _advOps.DeadlineRefMSShapeStyle = Task.GetTaskShapeStyle(aryRefTasks(i))
                        _advOps.DeadlineRefMSRelativeSizePercentage = (aryRefTasks(i).Height / _existingTask.Height) * 100
                        _advOps.DeadlineRefMSShapeColorRGB = aryRefTasks(i).Fill.ForeColor.RGB
                        _advOps.DeadlineRefMSText = aryRefTasks(i).TextFrame.TextRange.Text
                        _advOps.DeadlineRefMSTextAlignment = TextTools.GetShapeTextAlignment(aryRefTasks(i))

                        If refConnector IsNot Nothing Then _advOps.HasDeadlineRefMSConnector = True Else _advOps.HasDeadlineRefMSConnector = False
                    Case "other reference milestone"
                        _advOps.HasOtherRefMilestone = True
                        _advOps.OtherRefMSShapeStyle = Task.GetTaskShapeStyle(aryRefTasks(i))
                        _advOps.OtherRefMSDateField = Task.GetRefMSShapeMSPDateField(aryRefTasks(i))
                        _advOps.OtherRefMSRelativeSizePercentage = (aryRefTasks(i).Height / _existingTask.Height) * 100
                        _advOps.OtherRefMSShapeColorRGB = aryRefTasks(i).Fill.ForeColor.RGB
                        _advOps.OtherRefMSText = aryRefTasks(i).TextFrame.TextRange.Text
                        _advOps.OtherRefMSTextAlignment = TextTools.GetShapeTextAlignment(aryRefTasks(i))
                        If refConnector IsNot Nothing Then _advOps.HasOtherRefMSConnector = True Else _advOps.HasOtherRefMSConnector = False
                End Select
            Next
        End If

        ' Style controls are filled last, from a ShapeStyles built over the whole group, so they
        ' show the existing shape rather than saved defaults. CheckForLegend may still replace
        ' them afterwards.
        With shpStyle
            cboShapeStyle.Text = .ShapeStyle
            If .HasGradient = True Then
                radGradientFill.IsChecked = True
            Else
                radSolidFill.IsChecked = True
            End If
            cpLeftShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.LeftShapeFillColorRGB)
            cpMainShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.FillColorRGB)
            cpRightShapeFillColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.RightShapeFillColorRGB)
            If .HasOutline = True Then
                radIncludeOutline.IsChecked = True
            Else
                radNotOutline.IsChecked = True
            End If
            cpOutlineColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.OutlineColorRGB)
            numOutlineWeight.Value = .ShapeOutlineWeight
            chkAddBevel.IsChecked = .TopBevel
            chkAddShadow.IsChecked = .Shadow
            cpFontColor.CurrentColor = ColorUtilities.RGBtoSSIColor(.FontColorRGB)
            cboFontSize.Text = .FontSize
            chkFontBold.IsChecked = .FontBold
            chkFontItalic.IsChecked = .FontItalic
            chkFontUnderline.IsChecked = .FontUnderline
        End With

    End Sub

    ''' <summary>
    ''' A task counts as linked only when its alternative text yields unique IDs. The IDs are shown
    ''' comma-joined, so 12 and 15 appear as "12,15", and a non-empty stored category ticks the
    ''' category link box. Without IDs the task is shown as manual entry.
    ''' </summary>
    Private Sub PopulateExistingTaskMSPFields()
        Dim uids() As Integer = Task.GetTaskShapeMSPReferenceUIDs(_existingTask)
        Dim codeField As String = Task.GetTaskShapeMSPCodeField(_existingTask)

        If uids IsNot Nothing Then

            txtMSPUniqueIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(uids), ",")
            cboMSPCodeField.Text = codeField
            radMSPLink.IsChecked = True

            If Task.GetTaskShapeMSPCategory(_existingTask) <> "" Then
                chkLinkToMSPCategory.IsChecked = True
                txtMSPCategory.Text = Task.GetTaskShapeMSPCategory(_existingTask)
            Else
                chkLinkToMSPCategory.IsChecked = False
                txtMSPCategory.Text = ""
            End If

        Else

            radManualEntry.IsChecked = True

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the progress bar options from the bar shape's geometry and text. A bar whose top is
    ''' below the task top is "middle of the task", one matching both top and height is "Same height
    ''' as the task", and any other is "top of the task". Blank bar text gives alignment "none".
    ''' Otherwise the bar's lower-case alignment is used, and a value outside the five listed keeps
    ''' the previous setting.
    ''' </summary>
    Private Sub SetProgressBarAdvancedOptionsOnLoad(ByVal shp As PowerPoint.Shape)
        Dim prgbar As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(shp)

        If prgbar IsNot Nothing Then
            _advOps.HasProgressBar = True
            _advOps.ProgressBarRGB = prgbar.Fill.ForeColor.RGB

            If prgbar.Top > shp.Top Then
                _advOps.ProgressBarPosition = "middle of the task"
            ElseIf prgbar.Top = shp.Top And prgbar.Height = shp.Height Then
                _advOps.ProgressBarPosition = "Same height as the task"
            Else
                _advOps.ProgressBarPosition = "top of the task"
            End If

            If String.IsNullOrWhiteSpace(prgbar.TextFrame.TextRange.Text) Then
                _advOps.PctCompleteTextAlignment = "none"
            Else
                Select Case TextTools.GetShapeTextAlignment(prgbar).ToLower
                    Case "left"
                        _advOps.PctCompleteTextAlignment = "left"
                    Case "right"
                        _advOps.PctCompleteTextAlignment = "right"
                    Case "top"
                        _advOps.PctCompleteTextAlignment = "top"
                    Case "bottom"
                        _advOps.PctCompleteTextAlignment = "bottom"
                    Case "center"
                        _advOps.PctCompleteTextAlignment = "center"
                End Select
            End If

            ' Attaches a ProgressBar object to _advOps from the color, position and alignment just
            ' read, with 50 passed as given. SetAdvancedOptionsToTask sets PctComplete on this
            ' object before drawing it.
            _advOps.AddProgressBar(New ProgressBar(ColorUtilities.RGBtoARGB(_advOps.ProgressBarRGB), 50, _advOps.ProgressBarPosition, _advOps.PctCompleteTextAlignment))
        Else
            ' Without a bar, the alignment comes from the progress bar defaults. "Auto" mirrors
            ' the task text alignment: left text puts the percentage on the right, top maps to
            ' bottom, and center or any other value gives center.
            _advOps.HasProgressBar = False

            If Globals.PresentationPro.Defaults.ProgressBarDefaults.TextAlignment = "Auto" Then
                Select Case cboTextAlignment.Text
                    Case "left"
                        _advOps.PctCompleteTextAlignment = "right"
                    Case "right"
                        _advOps.PctCompleteTextAlignment = "left"
                    Case "top"
                        _advOps.PctCompleteTextAlignment = "bottom"
                    Case "bottom"
                        _advOps.PctCompleteTextAlignment = "top"
                    Case "center"
                        _advOps.PctCompleteTextAlignment = "center"
                    Case Else
                        _advOps.PctCompleteTextAlignment = "center"
                End Select
            Else
                _advOps.PctCompleteTextAlignment = Globals.PresentationPro.Defaults.ProgressBarDefaults.TextAlignment
            End If

            _advOps.ProgressBarPosition = Globals.PresentationPro.Defaults.ProgressBarDefaults.Position

        End If


        ' Automatic percent calculation is on exactly when the active slide has a status line
        ' shape. The same setting is copied onto the ProgressBar object when one exists.
        If StatusLine.GetStatusLineShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) IsNot Nothing Then
            _advOps.AutoCalcPctCpt = True
            If _advOps.ProgBar IsNot Nothing Then _advOps.ProgBar.AutoCalcPct = True
        Else
            _advOps.AutoCalcPctCpt = False
            If _advOps.ProgBar IsNot Nothing Then _advOps.ProgBar.AutoCalcPct = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the current culture and sets the Datepicker format to the correct date format for the culture
    ''' </summary>
    Private Sub GetDatePickerFormats()
        ' Both pickers start with the time picker shown; only the timeline branch below hides it.
        dpStart.TimePickerIsVisible = True
        dpFinish.TimePickerIsVisible = True
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            dpStart.DateFormat = "MM/dd/yyyy hh:mm tt"
            dpFinish.DateFormat = "MM/dd/yyyy hh:mm tt"

        Else
            With CultureInfo.CurrentCulture.DateTimeFormat
                dpStart.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
                dpFinish.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
            End With
        End If

        ' The timeline's granularity picks the display date formats. Daily and hourly timelines
        ' keep the time picker and get their own format lists. Any other timeline format switches
        ' the pickers to dates only with the short format list. The first format of the refilled
        ' list is then selected. With no timeline, the pickers keep date and time and the list
        ' from PopulateComboBoxes stays.
        Dim tl = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)

        If tl IsNot Nothing Then
            Select Case tl.TimelineFormat.ToLower
                Case "monthly & daily", "daily"
                    ComboBoxPopulator.PopulateDateFormatDaily(cboDisplayDateFormat)
                Case "daily & hourly", "hourly"
                    ComboBoxPopulator.PopulateDateFormatHourly(cboDisplayDateFormat)
                Case Else
                    If CultureInfo.CurrentCulture.Name = "en-US" Then
                        dpStart.DateFormat = "MM/dd/yyyy"
                        dpFinish.DateFormat = "MM/dd/yyyy"

                    Else
                        dpStart.DateFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                        dpFinish.DateFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                    End If
                    dpStart.TimePickerIsVisible = False
                    dpFinish.TimePickerIsVisible = False
                    ComboBoxPopulator.PopulateDateFormatShort(cboDisplayDateFormat)
            End Select
            cboDisplayDateFormat.Text = cboDisplayDateFormat.Items(0)
        End If

    End Sub

#End Region


#Region "Task Make"

    ''' <summary>
    ''' Build path for the Make button, which does nothing unless InputIsOkay passes. Styles are
    ''' built before the shape so the builders can apply them, and StartNewUndoEntry makes the
    ''' following PowerPoint changes one undo step. Editing first cleans the slide's task shapes.
    ''' Once a shape exists, date labels, gantt formatting, advanced options and text alignment are
    ''' applied in that order, then an optional legend. Task.SendEverythingToBack runs last, even
    ''' when no shape was made.
    ''' </summary>
    Private Sub MakeTask()
        If InputIsOkay() Then

            Dim shp As PowerPoint.Shape
            ' In linked mode CreateShapeStylesObject also writes the Project-derived type into
            ' cboTaskType before the builders read it.
            Dim shpStyles As ShapeStyles = CreateShapeStylesObject()

            Globals.PresentationPro.PPTApp.StartNewUndoEntry()


            If _existingTask Is Nothing Then
                If radManualEntry.IsChecked = True Then
                    shp = ReturnManualTaskShape(shpStyles)
                Else
                    shp = ReturnMSPLinkedShape(shpStyles)
                End If
            Else
                Task.CleanTaskShapes(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
                If radManualEntry.IsChecked = True Then
                    shp = ReturnManualTaskShape(shpStyles, True)
                Else
                    shp = ReturnMSPLinkedShape(shpStyles, True)
                End If

            End If

            ' ReturnMSPLinkedShape returns Nothing when the project, its dates or the date field
            ' are unusable. In that case only the final send-to-back step runs.
            If shp IsNot Nothing Then
                Task.AddTaskDates(shp, chkStartDateLeft.IsChecked, chkFinishDateLeft.IsChecked, chkStartDateRight.IsChecked, chkFinishDateRight.IsChecked, cboDisplayDateFormat.Text)

                If radDisplayGantt.IsChecked = True Then
                    Dim ganttFmt As GanttFormatter = CreateGanttFormatterObject()
                    ganttFmt.SetGanttShape(shp)
                End If

                SetAdvancedOptionsToTask(shp)

                TextTools.SetTextAlignment(cboTextAlignment.Text, shp)
                SetReferenceTasksTextAlignments(shp)

                ' After a legend is added, add-legend is cleared and follow-legend is ticked and
                ' shown, so the next build takes its styles from this legend.
                If chkAddLegend.IsChecked = True Then
                    Legend.AddLegend(Task.GetTaskShapePrimaryType(shp), cboShapeStyle.Text, shpStyles)
                    chkFollowLegend.Visibility = Windows.Visibility.Visible
                    chkAddLegend.IsChecked = False
                    chkFollowLegend.IsChecked = True
                End If

            End If


            Task.SendEverythingToBack(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        End If
    End Sub

    ''' <summary>
    ''' Applies the progress bar and reference shapes from _advOps. A task counts as a milestone
    ''' when either its primary or secondary type is "milestone", as with "Task/Milestone".
    ''' Milestones get no progress bar (the user is told) and only milestone reference shapes; other
    ''' tasks get only reference tasks.
    ''' </summary>
    Private Sub SetAdvancedOptionsToTask(ByVal t As PowerPoint.Shape)
        With _advOps
            If .HasProgressBar = True Then
                If Task.GetTaskShapePrimaryType(t).ToLower <> "milestone" And Task.GetTaskShapeSecondaryType(t).ToLower <> "milestone" Then 'No progress bars for milestones
                    ' In linked mode the percentage is read from Project through the chosen
                    ' percent field. Several UIDs use the hammock value across them, and a single
                    ' UID uses its own task's value. In manual mode the percentage typed in the
                    ' dialog is used.
                    If radMSPLink.IsChecked = True Then
                        Dim uids As Integer() = Task.GetTaskShapeMSPReferenceUIDs(t)
                        If uids.Count > 1 Then
                            .ProgBar.PctComplete = MSPUtilities.GetHammockPercentComplete(uids, MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text), MSPUtilities.GetPjPercentCompleteFieldFromString(_advOps.MSPPctCompleteField))
                        Else
                            .ProgBar.PctComplete = MSPUtilities.GetTaskPercentComplete(uids.First, MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text), MSPUtilities.GetPjPercentCompleteFieldFromString(_advOps.MSPPctCompleteField))
                        End If
                    Else
                        .ProgBar.PctComplete = .PctComplete
                    End If

                    ' No bar is drawn at 0 percent. Linked bars get ",MSP %F:" plus the field name
                    ' appended to their alternative text.
                    If .ProgBar.PctComplete > 0 Then
                        .ProgBar.CreateProgressBarShape(t)
                        If radMSPLink.IsChecked = True Then
                            ProgressBar.GetTaskProgressBarShape(t).AlternativeText += ",MSP %F:" & _advOps.MSPPctCompleteField
                        End If
                    End If

                Else
                    MsgBox("Progress bars cannot be added to milestones.", MsgBoxStyle.Information, "Presentation Professional")
                End If
            End If

            'Add Reference Tasks
            If Task.GetTaskShapePrimaryType(t).ToLower <> "milestone" And Task.GetTaskShapeSecondaryType(t).ToLower <> "milestone" Then
                If .HasBaselineRefTask = True Then CreateReferenceShape(t, TaskReferenceType.Baseline)
                If .HasOtherRefTask = True Then CreateReferenceShape(t, TaskReferenceType.Other)
            End If

            If Task.GetTaskShapePrimaryType(t).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(t).ToLower = "milestone" Then
                If .HasBaselineRefMilestone = True Then CreateReferenceShape(t, TaskReferenceType.Baseline)
                If .HasDeadlineRefMilestone = True Then CreateReferenceShape(t, TaskReferenceType.Deadline)
                If .HasOtherRefMilestone = True Then CreateReferenceShape(t, TaskReferenceType.Other)
            End If
        End With
    End Sub

    Private Sub SetReferenceTasksTextAlignments(t As PowerPoint.Shape)
        'Handled in the options form
    End Sub

    ''' <summary>
    ''' Works out the reference dates, then adds the shape. In linked mode, a baseline uses the
    ''' minimum BaselineStart and maximum BaselineFinish over the UIDs, and a deadline only the
    ''' maximum Deadline. An "other" reference uses the dialog's chosen fields, while manual mode
    ''' uses the dialog's dates. Any date left unset stays at DateTime.MinValue, which the add
    ''' methods reject with a message, for example when the project cannot be reached.
    ''' </summary>
    Private Sub CreateReferenceShape(ByVal shp As PowerPoint.Shape, ByVal reftype As TaskReferenceType)
        Dim refDateStart As Date
        Dim refDateFinish As Date


        If radMSPLink.IsChecked = True Then
            Dim prj As NetOffice.MSProjectApi.Project
            prj = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
            Dim uids() As Integer = Nothing

            If prj IsNot Nothing Then
                uids = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPUniqueIDs.Text, ","))
                If uids IsNot Nothing Then
                    Select Case reftype
                        Case TaskReferenceType.Baseline
                            refDateStart = MSPUtilities.GetMinStart(prj, uids, "BaselineStart")
                            refDateFinish = MSPUtilities.GetMaxFinish(prj, uids, "BaselineFinish")
                        Case TaskReferenceType.Deadline
                            refDateFinish = MSPUtilities.GetMaxFinish(prj, uids, "Deadline")
                        Case TaskReferenceType.Other
                            If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
                                refDateFinish = MSPUtilities.GetMaxFinish(prj, uids, _advOps.OtherRefMSDateField)
                            Else
                                refDateStart = MSPUtilities.GetMinStart(prj, uids, _advOps.OtherRefTaskStartField)
                                refDateFinish = MSPUtilities.GetMaxFinish(prj, uids, _advOps.OtherRefTaskFinishField)
                            End If
                    End Select
                Else
                    MsgBox("Reference shape data for the UIDs entered could not be found.", MsgBoxStyle.Exclamation, "Presentation Professional")
                End If
            Else
                MsgBox("Unable to access " & cboMSProjectFileNames.Text & ". Reference shapes cannot be added.", MsgBoxStyle.Exclamation, "Presentation Professional")
            End If
        Else
            If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
                refDateFinish = _advOps.OtherRefMSDate
            Else
                refDateStart = _advOps.OtherRefTaskStart
                refDateFinish = _advOps.OtherRefTaskFinish
            End If
        End If

        If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
            AddReferenceMS(shp, refDateFinish, reftype)
        Else
            ' A reference task is added only when its start is not after its finish; otherwise
            ' nothing is added and no message is shown.
            If refDateStart <= refDateFinish Then
                AddReferenceTask(shp, refDateStart, refDateFinish, reftype)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the slide's timeline covers minStart to maxFinish. With no timeline, a suggested
    ''' one is created from these bounds. Otherwise each bound is widened to the timeline's own
    ''' edge, and the user is asked to update when either bound reaches or passes that edge. For
    ''' example, timeline days 1–30 and task days 5–40: 1 &lt; 5 so minStart becomes 1, 30 is not
    ''' &gt; 40, and an update to 1–40 is offered.
    ''' </summary>
    Private Sub CheckTimeline(ByVal pres As PowerPoint.Presentation, slideID As Integer, ByVal minStart As Date, ByVal maxFinish As Date)
        Dim tl As Timeline = Timeline.ReturnTimelineObject(pres, slideID)
        Dim adjustedTimeline As Boolean = False

        If tl Is Nothing Then

            tl = Timeline.ReturnSuggestedTimeline(pres, slideID, minStart, maxFinish)
            tl.CreateTimeline(pres, slideID)
            'no existing timeline so exit sub
            Exit Sub
        End If
        'timeline exists
        If tl.Start < minStart Then
            minStart = tl.Start
        Else
            adjustedTimeline = True
        End If
        If tl.Finish > maxFinish Then
            maxFinish = tl.Finish
        Else
            adjustedTimeline = True
        End If

        If adjustedTimeline = True Then
            Timeline.AskToUpdateExistingTimelineTimescale(tl, minStart, maxFinish)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds an existing task in place. The grouped items are removed, and the main shape gets
    ''' new text, dates, its own ID, height and timeline position, then styles. Height changes by
    ''' the difference: 0.5 inch is 36 points, so a 30 point shape grows by 6. The task is then
    ''' found again by ID and stored in _existingTask, because its grouping was changed.
    ''' </summary>
    Private Function EditExistingTask(ByVal existingTimeline As Timeline, ByVal displayText As String, ByVal startDate As Date, ByVal finishDate As Date, ByVal shpStyles As ShapeStyles) As PowerPoint.Shape
        Dim mainShape As PowerPoint.Shape = Task.GetGroupedTaskMainShape(_existingTask)
        Task.RemoveTaskShapeGroupedItems(_existingTask)
        mainShape.TextFrame.TextRange.Text = displayText
        Task.UpdateTaskShapeStartDate(mainShape, startDate)
        Task.UpdateTaskShapeFinishDate(mainShape, finishDate)
        Task.UpdateTaskShapeID(mainShape, mainShape.Id)
        ShapeUtilities.ChangeShapeHeight(mainShape, numShapeHeight.Value * 72 - mainShape.Height)
        Task.AdjustTaskToTimeline(existingTimeline, mainShape)

        shpStyles.SetShapeStyles(mainShape)

        Task.UpdateTaskShapeStyle(mainShape, shpStyles.ShapeStyle)
        _existingTask = Task.GetTaskShapeByID(existingTimeline.Presentation, existingTimeline.SlideID, Task.GetTaskShapeID(mainShape))

        'Check for threading issue on PPT 2007
        If Task.IsGroupedStyle(_existingTask) = True And Task.GetTaskShapeStyle(mainShape) <> "Rectangle - Center" Then
            Task.UpdateTaskShapeStyle(mainShape, "Rectangle - Center")
        End If

        Return _existingTask

    End Function

    ''' <summary>
    ''' A milestone has only a finish date, so that date also serves as its start. The timeline
    ''' check runs before the shape is made, with bounds that include manual reference dates.
    ''' Editing deletes the additional shapes before rebuilding. All date labels are passed unticked
    ''' here, and MakeTask applies the chosen ones afterwards.
    ''' </summary>
    Private Function ReturnManualTaskShape(ByVal shpStyles As ShapeStyles, Optional ByVal editing As Boolean = False) As PowerPoint.Shape
        Dim pres = PPTUtilities.GetActivePpt
        Dim slideid = PPTUtilities.GetActiveSlideID
        Dim taskShp As PowerPoint.Shape
        Dim taskstart As Date
        If cboTaskType.Text.ToLower = "milestone" Then
            taskstart = dpFinish.SelectedDate
        Else
            taskstart = dpStart.SelectedDate
        End If

        CheckTimeline(pres, slideid, GetManualDateExtrema(True), GetManualDateExtrema(False)) 'true is for minstart and false is maxfinish.
        If editing = True Then
            Task.DeleteAdditionalShapes(_existingTask)
            taskShp = EditExistingTask(Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID), txtTaskText.Text, taskstart, dpFinish.SelectedDate, shpStyles)
        Else
            taskShp = Task.CreateTaskShape(pres, slideid, cboTaskType.Text, taskstart, dpFinish.SelectedDate, txtTaskText.Text, numTopMargin.Value, numShapeHeight.Value, shpStyles, False)
        End If

        Task.AddTaskDates(taskShp, False, False, False, False, String.Empty)
        Return taskShp
    End Function

    ''' <summary>
    ''' Returns the earliest date (min True) or the latest date among the task and any manual
    ''' "other" reference, for CheckTimeline. For example, a task starting on day 10 with another
    ''' reference task starting on day 4 returns day 4. SelectedDate.Value needs a date in the
    ''' picker, which InputIsOkay checks in manual mode.
    ''' </summary>
    Private Function GetManualDateExtrema(ByVal min As Boolean) As Object
        Dim arrDates(0) As Date, dateCount As Integer

        If min = True Then
            If cboTaskType.Text.ToLower = "milestone" Then
                arrDates(0) = dpFinish.SelectedDate.Value
            Else
                arrDates(0) = dpStart.SelectedDate.Value
            End If
        Else
            arrDates(0) = dpFinish.SelectedDate.Value
        End If

        dateCount += 1

        With _advOps
            If cboTaskType.Text.ToLower = "milestone" Then
                If .HasOtherRefMilestone = True Then AddToManualDateArray(arrDates, dateCount, .OtherRefMSDate)
            Else
                If .HasOtherRefTask = True Then
                    If min = True Then
                        AddToManualDateArray(arrDates, dateCount, .OtherRefTaskStart)
                    Else
                        AddToManualDateArray(arrDates, dateCount, .OtherRefTaskFinish)
                    End If
                End If
            End If
        End With

        If min = True Then
            Return arrDates.Min
        Else
            Return arrDates.Max
        End If

    End Function

    ''' <summary>
    ''' Grows the array by one and writes at index dateCount, which points just past the last filled
    ''' slot. Starting from one stored date, the first call fills index 1 and leaves the count at 2.
    ''' </summary>
    Private Sub AddToManualDateArray(ByRef dates() As Date, ByRef dateCount As Integer, ByVal newDate As Date)
        ReDim Preserve dates(dateCount)
        dates(dateCount) = newDate
        dateCount += 1
    End Sub

    ''' <summary>
    ''' Builds or rebuilds a shape from Project tasks. It returns Nothing when the project cannot be
    ''' opened, no usable dates are found, or the date field does not suit the task. Several UIDs
    ''' form a summary named by the user. A single UID takes its type, display text, optional extra
    ''' gantt text and percent from that task. The timeline is checked next, then the shape is made
    ''' and the link written to its alternative text.
    ''' </summary>
    Private Function ReturnMSPLinkedShape(ByVal shpStyles As ShapeStyles, Optional ByVal editing As Boolean = False) As PowerPoint.Shape
        Dim uidInts() As Integer = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPUniqueIDs.Text, ","))
        Dim app As NetOffice.MSProjectApi.Application = MSPUtilities.GetMSProjectApp
        Dim taskObject As NetOffice.MSProjectApi.Task
        Dim taskShp As PowerPoint.Shape = Nothing
        Dim taskType As String
        Dim displayText As String = ""
        Dim taskStart As Date
        Dim taskFinish As Date
        Dim prjObject = MSPUtilities.GetProjectObjectFromSelectedProject(cboMSProjectFileNames.Text)

        If prjObject Is Nothing Then Return Nothing

        ' Writes the parsed IDs back comma-joined so the text box matches the IDs actually used.
        txtMSPUniqueIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(uidInts), ",")
        GetStartAndFinishDates(uidInts, prjObject, taskStart, taskFinish)

        ' Either extreme on either date means no usable value was found in the selected field(s),
        ' so nothing is created.
        If taskStart = DateTime.MinValue Or taskStart = DateTime.MaxValue Or taskFinish = DateTime.MinValue Or taskFinish = DateTime.MaxValue Then
            MsgBox("No valid dates could be found in the date field(s) selected. Please try a different option", MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")
            Return Nothing
        End If


        ' A summary spans several tasks, so it needs a start/finish pair such as "Start/Finish"; a
        ' single date field is refused.
        If uidInts.Length > 1 Then 'This is a summary task
            If cboMSPDateFields.Text.Contains("/") = False Then
                MsgBox("The date field selected is not valid. Please Try a different option.", MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")
                Return Nothing
            End If

            taskType = "Summary"

            If editing = True Then
                displayText = Task.GetGroupedTaskMainShape(_existingTask).TextFrame.TextRange.Text
            Else
                ' No single task supplies a name, so a new summary's text comes from the user,
                ' while an edit keeps the existing text.
                displayText = InputBox("Please enter a name for the task shape.", "Enter name") 'Always ask for name for Summary tasks
            End If

        Else 'single uid not summary task

            taskObject = prjObject.Tasks.UniqueID(uidInts(0))

            ' A single date field is accepted only for a Project milestone; any other task needs a
            ' pair.
            If taskObject.Milestone = False And cboMSPDateFields.Text.Contains("/") = False Then
                MsgBox("The date field selected is not valid. Please Try a different option.", MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")
                Return Nothing
            End If

            If cboMSPDisplayTextField.Text <> "None" Then displayText = taskObject.GetField(app.FieldNameToFieldConstant(cboMSPDisplayTextField.Text))

            If chkAddAddtionalGanttText.IsChecked = True Then txtAdditonalGanttText.Text = taskObject.GetField(app.FieldNameToFieldConstant(cboAdditionGanttTextMSPField.Text))

            ' The code field decides the type, and the styles are rebuilt for it. A Project
            ' milestone coded as something else gets a combined type such as "Task/Milestone".
            ' When editing with follow-legend on, a legend style that is not a milestone shape is
            ' replaced by the existing shape's style.
            taskType = MSPUtilities.GetTaskType(taskObject, cboMSPCodeField.Text, False, True)

            shpStyles = CreateShapeStylesObject(taskType)

            If taskObject.Milestone And taskType <> "Milestone" Then
                taskType &= "/Milestone"
                If editing = True AndAlso chkFollowLegend.IsChecked = True AndAlso Not ShapeStyles.ShapeStyleIsMilestoneShape(shpStyles.ShapeStyle) Then
                    shpStyles.ShapeStyle = Task.GetTaskShapeStyle(_existingTask)
                End If
            End If

            ' Percent text such as "45%" loses its last character and becomes 45. A value below 1
            ' or unreadable text removes the bar, and a value above 100 is capped at 100.
            If _advOps.HasProgressBar = True Then
                Try
                    Dim pctCompleteString As String = taskObject.GetField(app.FieldNameToFieldConstant(_advOps.MSPPctCompleteField))
                    If pctCompleteString.Contains("%") = True Then
                        _advOps.ProgBar.PctComplete = CInt(Left(pctCompleteString, pctCompleteString.Length - 1))
                    Else
                        _advOps.ProgBar.PctComplete = CInt(pctCompleteString)
                    End If

                    If _advOps.ProgBar.PctComplete < 1 Then _advOps.HasProgressBar = False
                    If _advOps.ProgBar.PctComplete > 100 Then _advOps.ProgBar.PctComplete = 100
                Catch ex As Exception
                    _advOps.HasProgressBar = False
                End Try

            End If

        End If

        ' The timeline bounds start from the task's own dates and widen to any reference fields
        ' chosen in _advOps for this type.
        CheckTimeline(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, GetMSPLinkedDateExtrema(taskType, uidInts, prjObject, True, taskStart), GetMSPLinkedDateExtrema(taskType, uidInts, prjObject, False, taskFinish)) 'true is for minstart and false is maxfinish.

        If editing = True Then
            taskShp = EditExistingTask(Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID), displayText, taskStart, taskFinish, shpStyles)
        Else
            taskShp = Task.CreateTaskShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, taskType, taskStart, taskFinish, displayText, numTopMargin.Value, numShapeHeight.Value, shpStyles, False)
        End If

        Task.AddTaskDates(taskShp, False, False, False, False, String.Empty)
        ' The alternative text is rebuilt from scratch. For example, UIDs 12 and 15 with field
        ' pair "Start/Finish" give "MSP UIDs:12;15,MSP MF:Unique ID,MSP CF:" plus the code field,
        ' then ",MSP DFs:Start/Finish". The trailing ";" left by the loop is cut before the other
        ' keys are added.
        taskShp.AlternativeText = "MSP UIDs:"

        For i As Integer = 0 To UBound(uidInts)
            taskShp.AlternativeText &= uidInts(i) & ";"
        Next i

        taskShp.AlternativeText = Left(taskShp.AlternativeText, taskShp.AlternativeText.Length - 1)

        taskShp.AlternativeText &= ",MSP MF:Unique ID,MSP CF:" & cboMSPCodeField.Text & ",MSP DFs:" & cboMSPDateFields.Text

        If chkLinkToMSPCategory.IsChecked = True Then taskShp.AlternativeText &= ",MSP Cat:" & txtMSPCategory.Text

        ' The main shape inside the group carries the same link text as the group.
        Task.GetGroupedTaskMainShape(taskShp).AlternativeText = taskShp.AlternativeText

        Return taskShp
    End Function

    ''' <summary>
    ''' A field pair "A/B" takes the earliest A and the latest B over the UIDs, as with
    ''' "Start/Finish". A single field such as "Deadline" is used for both bounds.
    ''' </summary>
    Private Sub GetStartAndFinishDates(ByVal UIDInts() As Integer, ByVal prj As NetOffice.MSProjectApi.Project, ByRef taskStart As Date, ByRef taskFinish As Date)
        If cboMSPDateFields.Text.Contains("/") Then
            Dim dates() As String = cboMSPDateFields.Text.Split("/"c)
            taskStart = MSPUtilities.GetMinStart(prj, UIDInts, dates(0))
            taskFinish = MSPUtilities.GetMaxFinish(prj, UIDInts, dates(1))
        Else
            taskStart = MSPUtilities.GetMinStart(prj, UIDInts, cboMSPDateFields.Text)
            taskFinish = MSPUtilities.GetMaxFinish(prj, UIDInts, cboMSPDateFields.Text)
        End If
    End Sub

    ''' <summary>
    ''' Collects dates like GetManualDateExtrema, but from Project fields. When given, baseDate
    ''' stands in for the task's own date; otherwise Start or Finish is read over the UIDs.
    ''' Milestone types, including combined ones, add their reference milestone fields, and other
    ''' types add baseline or other task fields. Returns the minimum or maximum of everything
    ''' collected.
    ''' </summary>
    Private Function GetMSPLinkedDateExtrema(ByVal taskType As String, ByVal validUIDs() As Integer, ByVal prj As NetOffice.MSProjectApi.Project, ByVal min As Boolean,
                                                Optional ByVal baseDate As Date = #12/31/9999#) As Object
        Dim arrDates(0) As Date, dateCount As Integer

        ' #12/31/9999# is the "not given" default. Both calls in ReturnMSPLinkedShape pass a real
        ' date.
        If baseDate <> #12/31/9999# Then
            arrDates(0) = baseDate
        ElseIf min = True Then
            arrDates(0) = MSPUtilities.GetMinStart(prj, validUIDs, "Start")
        Else
            arrDates(0) = MSPUtilities.GetMaxFinish(prj, validUIDs, "Finish")
        End If

        dateCount += 1


        With _advOps
            ' The type "Milestone" and combined types such as "Task/Milestone" take the milestone
            ' reference fields. Other types take the task ones.
            If taskType.ToLower = "milestone" OrElse taskType.ToLower.EndsWith("/milestone") Then
                If .HasBaselineRefMilestone = True Then AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, "BaselineFinish")
                If .HasDeadlineRefMilestone = True Then AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, "Deadline")
                If .HasOtherRefMilestone = True Then AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, .OtherRefMSDateField)
            Else
                If .HasBaselineRefTask = True Then AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, "Baseline")
                If .HasOtherRefTask = True Then
                    If min = True Then
                        AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, .OtherRefTaskStartField)
                    Else
                        AddToMSPDateArray(arrDates, dateCount, prj, validUIDs, min, .OtherRefTaskFinishField)
                    End If
                End If
            End If
        End With

        If min = True Then
            Return arrDates.Min
        Else
            Return arrDates.Max
        End If

    End Function

    ''' <summary>
    ''' "Baseline" is resolved by direction: BaselineStart for the minimum and BaselineFinish for
    ''' the maximum. The value read is then appended, as AddToManualDateArray does.
    ''' </summary>
    Private Sub AddToMSPDateArray(ByRef dates() As Date, ByRef dateCount As Integer, ByRef prj As NetOffice.MSProjectApi.Project, ByRef validUIDs() As Integer, ByVal min As Boolean, ByVal field As String)
        If field.ToLower = "baseline" Then
            If min Then
                field = "BaselineStart"
            Else
                field = "BaselineFinish"
            End If
        End If


        ReDim Preserve dates(dateCount)

        If min = True Then
            dates(dateCount) = MSPUtilities.GetMinStart(prj, validUIDs, field)
        Else
            dates(dateCount) = MSPUtilities.GetMaxFinish(prj, validUIDs, field)
        End If

        dateCount += 1

    End Sub

    ''' <summary>
    ''' Adds one reference task to the main task. A baseline reference records the BaselineStart and
    ''' BaselineFinish names, and an other reference records the dialog's fields. A start of
    ''' MaxValue or a finish of MinValue means Project gave no date, so a message is shown instead.
    ''' The reference gets the same date labels as the task, and in linked mode alternative text
    ''' such as "MSP SF:BaselineStart,MSP FF:BaselineFinish".
    ''' </summary>
    Private Sub AddReferenceTask(ByVal TaskShape As PowerPoint.Shape, ByVal start As DateTime, ByVal finish As DateTime, ByVal refType As TaskReferenceType)
        Dim RefTask As PowerPoint.Shape
        Dim RefText As String
        Dim RefStart As String
        Dim RefFinish As String
        Dim RefStyle As ShapeStyles
        If refType = TaskReferenceType.Baseline Then
            RefText = _advOps.BaselineRefTaskText
            RefStart = "BaselineStart"
            RefFinish = "BaselineFinish"
        Else
            RefText = _advOps.OtherRefTaskText
            RefStart = _advOps.OtherRefTaskStartField
            RefFinish = _advOps.OtherRefTaskFinishField
        End If

        If start <> DateTime.MaxValue And finish <> DateTime.MinValue Then
            RefStyle = Task.GetReferenceShapeStyles(TaskShape, refType)

            ' Text alignment and relative size come from the saved reference defaults for this
            ' type, not from the values held in _advOps.
            Dim RefDefaults As RefTaskDefaultSettings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(refType)

            RefTask = Task.CreateReferenceTaskShape(TaskShape, refType, start, finish, RefText, RefDefaults.TextAlignment,
                                       RefDefaults.RelativeSize, RefStyle, -1)

            Task.AddTaskDates(RefTask, chkStartDateLeft.IsChecked.Value, chkFinishDateLeft.IsChecked.Value, chkStartDateRight.IsChecked.Value, chkFinishDateRight.IsChecked.Value, cboDisplayDateFormat.Text)

            If radMSPLink.IsChecked = True Then RefTask.AlternativeText = "MSP SF:" & RefStart & ",MSP FF:" & RefFinish

            If chkAddLegend.IsChecked = True Then Legend.AddReferenceShapeLegend(RefTask, RefStyle)
        Else
            MsgBox("Reference task could not be added. Dates in MS Project may be NA.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If

    End Sub

    ''' <summary>
    ''' Milestone counterpart of AddReferenceTask: one date is used, and either extreme value is
    ''' rejected. Linked references are tagged like "MSP DF:Deadline". Whether a connecting line is
    ''' drawn comes from the saved defaults.
    ''' </summary>
    Private Sub AddReferenceMS(ByVal MSShape As PowerPoint.Shape, ByVal refDate As DateTime, ByVal refType As TaskReferenceType)
        Dim RefMS As PowerPoint.Shape
        Dim RefText As String
        Dim RefDateField As String
        Select Case refType
            Case TaskReferenceType.Baseline
                RefText = _advOps.BaselineRefMSText
                RefDateField = "BaselineFinish"
            Case TaskReferenceType.Deadline
                RefText = _advOps.DeadlineRefMSText
                RefDateField = "Deadline"
            Case Else
                RefText = _advOps.OtherRefMSText
                RefDateField = _advOps.OtherRefMSDateField
        End Select

        If refDate <> DateTime.MinValue And refDate <> DateTime.MaxValue Then

            Dim RefStyle As ShapeStyles = Task.GetReferenceShapeStyles(MSShape, refType)
            Dim RefDefaults As RefMilestoneDefaultSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(refType)

            RefMS = Task.CreateReferenceMilestone(MSShape, refType, refDate, RefText, RefDefaults.TextAlignment,
                                RefDefaults.RelativeSize, RefStyle, -1, RefDefaults.AddConnectingLine)

            Task.AddTaskDates(RefMS, chkStartDateLeft.IsChecked, chkFinishDateLeft.IsChecked, chkStartDateRight.IsChecked, chkFinishDateRight.IsChecked, cboDisplayDateFormat.Text)

            If radMSPLink.IsChecked = True Then RefMS.AlternativeText = "MSP DF:" & RefDateField

            If chkAddLegend.IsChecked = True Then Legend.AddReferenceShapeLegend(RefMS, RefStyle)
        Else
            MsgBox("Reference milestone could not be added. Dates in MS Project may be NA.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If

    End Sub

    ''' <summary>
    ''' The finish-before-start check skips milestones. It also passes when either picker is empty,
    ''' since the comparison is then Nothing; a manual entry with an empty date picker is then
    ''' refused below.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim errCount As Integer = 0
        Dim msg As String
        Dim isOkay As Boolean = False

        If dpStart.SelectedDate > dpFinish.SelectedDate And cboTaskType.Text <> "Milestone" Then
            MsgBox("The finish date cannot be before the start date. Please update start/finish dates.", MsgBoxStyle.Critical, "Presentation Professional")
            Return False
        End If

        ' Problems are gathered into one message and one count, so every error shows in a single
        ' box.
        msg = "Please correct your input for the following items: " & vbNewLine

        If radMSPLink.IsChecked = True Then
            If InputValidation.MSPUIDInputIsOkay(txtMSPUniqueIDs.Text) = False Then
                msg &= "MS Project Unique IDs" & vbNewLine
                errCount += 1
            End If
        End If

        ' A manual task is built from its dates; a milestone has only the finish date.
        If radManualEntry.IsChecked = True Then
            If IsDate(dpStart.SelectedDate) = False And cboTaskType.Text.ToLower <> "milestone" Then
                msg &= "Start date" & vbNewLine
                errCount += 1
            End If
            If IsDate(dpFinish.SelectedDate) = False Then
                msg &= "Finish date" & vbNewLine
                errCount += 1
            End If
        End If

        ' Font size is checked only when styles come from the form. With follow-legend ticked,
        ' CheckForLegend runs again instead, which unticks follow-legend if the legend has gone.
        If chkFollowLegend.IsChecked = False Then
            If InputValidation.FontSizeIsOkay(cboFontSize.Text) = False Then
                errCount += 1
                msg &= vbNewLine & "Invalid font size."
            End If
        Else
            CheckForLegend()
        End If

        If errCount > 0 Then
            MsgBox(msg, MsgBoxStyle.Critical, "Presentation Professional")
            isOkay = False
        Else
            isOkay = True
        End If

        ' The Project check runs last and only when everything else passed, because it may prompt
        ' the user and rewrite the UID text.
        If radMSPLink.IsChecked = True AndAlso isOkay = True Then isOkay = IsMSPInputOkay()

        Return isOkay

    End Function

    ''' <summary>
    ''' Checks the UIDs against the chosen project and splits them into found and missing IDs. With
    ''' some missing, the user may continue with only the found ones, which then replace the text:
    ''' "12,99" with 99 missing becomes "12". Finding no IDs, a project that cannot be opened, or
    ''' declining returns False. The category is refreshed when the project opened and the category
    ''' link is ticked.
    ''' </summary>
    Private Function IsMSPInputOkay() As Boolean
        Dim mspEntryOkay As Boolean = True
        Dim app As NetOffice.MSProjectApi.Application = MSPUtilities.GetMSProjectApp
        Dim uidInts() As Integer = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPUniqueIDs.Text, ","))
        Dim returnIDs() As Integer

        If app IsNot Nothing Then
            Dim prj As NetOffice.MSProjectApi.Project = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
            If prj IsNot Nothing Then
                returnIDs = MSPUtilities.GetValidUniqueIDs(prj, uidInts)
                Dim invalidIDs() As Integer = MSPUtilities.GetInvalidUniqueIDs(prj, uidInts)

                If returnIDs IsNot Nothing AndAlso returnIDs.Length > 0 Then
                    Dim result As Integer = vbNo

                    If invalidIDs IsNot Nothing AndAlso invalidIDs.Length > 0 Then
                        result = MsgBox("the following unique IDs could not be found in the project " & cboMSProjectFileNames.Text & vbNewLine & vbNewLine &
                                        String.Join(",", invalidIDs) & vbNewLine & vbNewLine &
                                        "Start and finish dates will be determined by the unique IDs that were found. would you like to continue?",
                                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Presentation Professional")
                    Else
                        result = vbYes
                    End If

                    If result = vbYes Then
                        'Continue with Okay input
                        txtMSPUniqueIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(returnIDs), ",")
                    Else
                        mspEntryOkay = False 'user wants to cancel
                    End If
                Else
                    mspEntryOkay = False
                    MsgBox("None of the unique IDs entered could be found in the project " & Me.cboMSProjectFileNames.Text & vbNewLine & vbNewLine &
                           "Please enter valid unique IDs or change the project file and try again.", MsgBoxStyle.Critical, "Presenation Professional")
                End If
                'Get Category
                If chkLinkToMSPCategory.IsChecked = True Then SetMSPCategoryText()
            Else
                mspEntryOkay = False
                MsgBox("Unable to open the project file selected. Please select a different project file.", MsgBoxStyle.Critical, "Presentation Professional")
            End If
        End If

        Return mspEntryOkay

    End Function

    ''' <summary>
    ''' The top margin in inches is converted to points and halved, so 0.5 inch gives 18. Extra
    ''' gantt text is passed only when its box is ticked.
    ''' </summary>
    Private Function CreateGanttFormatterObject() As GanttFormatter
        Dim addtionalGanttText As String = ""

        If chkAddAddtionalGanttText.IsChecked = True Then addtionalGanttText = txtAdditonalGanttText.Text

        Return New GanttFormatter(numTopMargin.Value * 72 / 2, cboGanttLineStyle.Text, numGanttLineWeight.Value, Extentions.ToARGB(cpGanttLineColor.CurrentColor), addtionalGanttText)

    End Function

    ''' <summary>
    ''' Decides the styles for the shape being built. In linked mode the type comes from Project and
    ''' is written back to cboTaskType. Several UIDs give "Summary"; one gives "Task", "Summary" or
    ''' "Milestone", and Milestone wins because it is checked last. With follow-legend on, that
    ''' type's legend shape supplies the styles. Without a legend, or with follow-legend off, the
    ''' form's controls do.
    ''' </summary>
    Private Function CreateShapeStylesObject(Optional ByVal taskType As String = "") As ShapeStyles
        Dim shpStyles As ShapeStyles
        Dim styleShp As PowerPoint.Shape

        If taskType = "" Then taskType = cboTaskType.Text

        If radMSPLink.IsChecked = True Then

            If Split(txtMSPUniqueIDs.Text, ",").Length > 1 Then
                taskType = "Summary"
            Else
                Dim prj = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
                taskType = "Task"

                If CBool(prj.Tasks.UniqueID(txtMSPUniqueIDs.Text).Summary) = True Then taskType = "Summary"
                If CBool(prj.Tasks.UniqueID(txtMSPUniqueIDs.Text).Milestone) = True Then taskType = "Milestone"
            End If

            If cboTaskType.Text <> taskType Then cboTaskType.Text = taskType

        End If

        If chkFollowLegend.IsChecked = True Then
            styleShp = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, taskType)
            If styleShp IsNot Nothing Then
                shpStyles = New ShapeStyles(styleShp)

            Else
                shpStyles = New ShapeStyles(cboShapeStyle.Text, radGradientFill.IsChecked, cpLeftShapeFillColor.CurrentColor.RGB, cpMainShapeFillColor.CurrentColor.RGB, cpRightShapeFillColor.CurrentColor.RGB,
                                    radIncludeOutline.IsChecked, cpOutlineColor.CurrentColor.RGB, numOutlineWeight.Value, chkAddBevel.IsChecked, chkAddShadow.IsChecked, cpFontColor.CurrentColor.RGB, cboFontSize.Text,
                                    cboTextAlignment.Text, chkFontBold.IsChecked, chkFontItalic.IsChecked, chkFontUnderline.IsChecked)
            End If
        Else
            shpStyles = New ShapeStyles(cboShapeStyle.Text, radGradientFill.IsChecked, cpLeftShapeFillColor.CurrentColor.RGB, cpMainShapeFillColor.CurrentColor.RGB, cpRightShapeFillColor.CurrentColor.RGB,
                                        radIncludeOutline.IsChecked, cpOutlineColor.CurrentColor.RGB, numOutlineWeight.Value, chkAddBevel.IsChecked, chkAddShadow.IsChecked, cpFontColor.CurrentColor.RGB, cboFontSize.Text,
                                        cboTextAlignment.Text, chkFontBold.IsChecked, chkFontItalic.IsChecked, chkFontUnderline.IsChecked)

        End If

        Return shpStyles
    End Function

    ''' <summary>
    ''' Reads the project category into the text box for the selected file. An empty selection or a
    ''' project that cannot be opened leaves the text unchanged.
    ''' </summary>
    Private Sub SetMSPCategoryText()
        If cboMSProjectFileNames.SelectedItem <> "" Then
            Dim prj As NetOffice.MSProjectApi.Project = MSPUtilities.SetProjectObject(cboMSProjectFileNames.SelectedItem)
            If prj IsNot Nothing Then
                txtMSPCategory.Text = MSPUtilities.GetProjectCategory(prj)
            End If
        End If
    End Sub

#End Region

#Region "Link to Legend"

    ''' <summary>
    ''' Following a legend hides the style tab and the add-legend box, since the styles then come
    ''' from the legend.
    ''' </summary>
    Private Sub ChkFollowLegend_Checked(sender As Object, e As RoutedEventArgs) Handles chkFollowLegend.Checked
        chkAddLegend.IsChecked = False
        chkAddLegend.Visibility = Windows.Visibility.Collapsed
        tabShapeStyleOptions.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Unticking brings both back, and add-legend stays unticked.
    ''' </summary>
    Private Sub ChkFollowLegend_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkFollowLegend.Unchecked
        chkAddLegend.Visibility = Windows.Visibility.Visible
        tabShapeStyleOptions.Visibility = Windows.Visibility.Visible
    End Sub

#End Region

#Region "Linked and Manual Entry Events"

#Region "Manual Entry"

    ''' <summary>
    ''' Styles whose name contains "w/bar" have left and right parts. For those, the extra color
    ''' pickers appear and the main color is relabelled as the middle one; other styles hide them.
    ''' </summary>
    Private Sub CboShapeStyle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboShapeStyle.SelectionChanged
        'Show second left shape fill color picker if shape style has a bar that is filled by the task status

        Try
            If cboShapeStyle.SelectedItem IsNot Nothing Then
                If cboShapeStyle.SelectedItem.ToString.ToLower.Contains("w/bar") = True Then
                    lblLeftShapeFillColor.Visibility = Windows.Visibility.Visible
                    cpLeftShapeFillColor.Visibility = Windows.Visibility.Visible
                    lblRightShapeFillColor.Visibility = Windows.Visibility.Visible
                    cpRightShapeFillColor.Visibility = Windows.Visibility.Visible
                    lblMainShapeFillColor.Text = "Middle shape color:"
                Else
                    lblLeftShapeFillColor.Visibility = Windows.Visibility.Collapsed
                    cpLeftShapeFillColor.Visibility = Windows.Visibility.Collapsed
                    lblRightShapeFillColor.Visibility = Windows.Visibility.Collapsed
                    cpRightShapeFillColor.Visibility = Windows.Visibility.Collapsed
                    lblMainShapeFillColor.Text = "Color:"
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared by the four date label boxes: enforce one label per side, then update whether the
    ''' format combo is visible.
    ''' </summary>
    Private Sub ChkDisplayDate_Checked(sender As Object, e As RoutedEventArgs) Handles chkStartDateLeft.Checked, chkStartDateRight.Checked, chkFinishDateLeft.Checked, chkFinishDateRight.Checked
        ControlDisplayDateCheckboxes(sender)
        DisplayDateFormatOptions()
    End Sub

    Private Sub ChkDisplayDate_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkStartDateLeft.Unchecked, chkStartDateRight.Unchecked, chkFinishDateLeft.Unchecked, chkFinishDateRight.Unchecked
        ControlDisplayDateCheckboxes(sender)
        DisplayDateFormatOptions()
    End Sub

    ''' <summary>
    ''' Start and finish labels on the same side exclude each other. Ticking one unticks the other,
    ''' which raises Unchecked and calls here again with no further change. Left and right are
    ''' independent, so start-left and finish-right can both be ticked.
    ''' </summary>
    Private Sub ControlDisplayDateCheckboxes(ByVal sender As CheckBox)
        Select Case sender.Name
            Case "chkStartDateLeft"
                If chkStartDateLeft.IsChecked Then chkFinishDateLeft.IsChecked = False
            Case "chkFinishDateLeft"
                If chkFinishDateLeft.IsChecked Then chkStartDateLeft.IsChecked = False
            Case "chkStartDateRight"
                If chkStartDateRight.IsChecked Then chkFinishDateRight.IsChecked = False
            Case "chkFinishDateRight"
                If chkFinishDateRight.IsChecked Then chkStartDateRight.IsChecked = False
        End Select
    End Sub

#End Region

#Region "Link to MS Project"

    ''' <summary>
    ''' Both handlers refresh which extra gantt text input is shown.
    ''' </summary>
    Private Sub ChkAddAddtionalGanttText_Checked(sender As Object, e As RoutedEventArgs) Handles chkAddAddtionalGanttText.Checked
        ShowAdditionalGanttTextOptions()
    End Sub

    Private Sub ChkAddAddtionalGanttText_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkAddAddtionalGanttText.Unchecked
        ShowAdditionalGanttTextOptions()
    End Sub

    ''' <summary>
    ''' Both entry radios share this handler. Choosing the Project link refreshes the open project
    ''' list and selects the active file when Project is running.
    ''' </summary>
    Private Sub RadEntry_Checked(sender As Object, e As RoutedEventArgs) Handles radManualEntry.Checked, radMSPLink.Checked
        ShowAdditionalGanttTextOptions()
        If sender.name = "radMSPLink" Then
            If MSPUtilities.ProjectIsOpen Then
                ComboBoxPopulator.PopulateOpenMSProjectFileNames(cboMSProjectFileNames)
                cboMSProjectFileNames.Text = MSPUtilities.GetActiveProjectFileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linked mode takes the extra gantt text from a Project field, while manual mode types it in;
    ''' an unticked box hides all three controls. An indeterminate checkbox matches no branch and
    ''' leaves visibility unchanged.
    ''' </summary>
    Private Sub ShowAdditionalGanttTextOptions()
        If radMSPLink.IsChecked = True AndAlso chkAddAddtionalGanttText.IsChecked = True Then
            txtAdditonalGanttText.Visibility = Windows.Visibility.Collapsed
            lblMSPGanttTextField.Visibility = Windows.Visibility.Visible
            cboAdditionGanttTextMSPField.Visibility = Windows.Visibility.Visible
        ElseIf radManualEntry.IsChecked = True AndAlso chkAddAddtionalGanttText.IsChecked = True Then
            txtAdditonalGanttText.Visibility = Windows.Visibility.Visible
            lblMSPGanttTextField.Visibility = Windows.Visibility.Collapsed
            cboAdditionGanttTextMSPField.Visibility = Windows.Visibility.Collapsed
        ElseIf chkAddAddtionalGanttText.IsChecked = False Then
            txtAdditonalGanttText.Visibility = Windows.Visibility.Collapsed
            lblMSPGanttTextField.Visibility = Windows.Visibility.Collapsed
            cboAdditionGanttTextMSPField.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Clears the text entry box when the user clicks into it
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtTaskText_GotKeyboardFocus(sender As Object, e As Input.KeyboardFocusChangedEventArgs) Handles txtTaskText.GotKeyboardFocus
        ' Only the exact placeholder sentence is cleared; text the user typed stays.
        If txtTaskText.Text = "This is the text that will appear on the shape." Then txtTaskText.Text = ""
    End Sub

    ''' <summary>
    ''' An empty result from the browse dialog does nothing. A file already listed is selected, and
    ''' a new one is added and then selected. The category is refreshed when the category link is
    ''' ticked.
    ''' </summary>
    Private Sub BtnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowseForMSProjectFile.Click
        Dim projFile As String = MSPUtilities.BrowseForProjectFile

        If projFile <> "" Then
            Dim itemExists As Boolean
            For i As Integer = 0 To cboMSProjectFileNames.Items.Count - 1
                If projFile = cboMSProjectFileNames.Items(i) Then
                    itemExists = True
                    cboMSProjectFileNames.Text = cboMSProjectFileNames.Items(i).ToString
                    Exit For
                End If
            Next

            If itemExists = False Then
                cboMSProjectFileNames.Items.Add(projFile)
                cboMSProjectFileNames.Text = projFile
            End If

            If chkLinkToMSPCategory.IsChecked = True Then SetMSPCategoryText()

        End If

    End Sub

    Private Sub BtnSeeDisplayExamples_Click(sender As Object, e As RoutedEventArgs) Handles btnSeeDisplayExamples.Click
        Dim examplesForm As New frmDisplayExamples
        examplesForm.ShowCenteredIn(PresentationPro.PPTWindow)
    End Sub

#End Region

#End Region

#Region "Advanced Options"

    ''' <summary>
    ''' The dialog depends on the entry mode: manual entry opens the one with date fields, and
    ''' Project link opens the one that picks fields.
    ''' </summary>
    Private Sub BtnShowAdvancedTaskToolOptions_Click(sender As Object, e As RoutedEventArgs) Handles btnShowAdvancedTaskToolOptions.Click
        If radManualEntry.IsChecked = True Then
            GetManualEntryAdvancedOps()
        Else
            GetMSPEntryAdvancedOps()
        End If

    End Sub

    ''' <summary>
    ''' Copies _advOps into the manual dialog, including the pickers' date formats, then replaces
    ''' _advOps with the dialog's result after it closes. Only the reference group matching the task
    ''' type is enabled: a milestone gets the reference milestone group, and any other type the
    ''' reference task group.
    ''' </summary>
    Private Sub GetManualEntryAdvancedOps()
        Dim advOptForm As New frmAdvancedTaskOptions

        If _advOps IsNot Nothing Then
            advOptForm.chkAddProgressBar.Checked = _advOps.HasProgressBar
            advOptForm.cpProgressBarColor.CurrentColor = ColorUtilities.RGBtoSSIColor(_advOps.ProgressBarRGB)
            advOptForm.cboProgressBarPosition.Text = _advOps.ProgressBarPosition
            advOptForm.cboPctCompleteTextAlignment.Text = _advOps.PctCompleteTextAlignment
            advOptForm.chkAutoCalcPctComplete.Checked = _advOps.AutoCalcPctCpt
            advOptForm.numUpDownPctComplete.Value = _advOps.PctComplete

            advOptForm.dtRefTaskStart.CustomFormat = dpStart.DateFormat
            advOptForm.dtRefTaskFinish.CustomFormat = dpFinish.DateFormat
            advOptForm.dtRefMSDate.CustomFormat = dpFinish.DateFormat

            advOptForm.dtRefTaskStart.Value = _advOps.OtherRefTaskStart
            advOptForm.dtRefTaskFinish.Value = _advOps.OtherRefTaskFinish
            advOptForm.cboRefTaskShapeStyle.Text = _advOps.OtherRefTaskShapeStyle
            advOptForm.numUpDownRefTaskRelSize.Value = _advOps.OtherRefTaskRelativeSizePercentage
            advOptForm.cpRefTaskColor.CurrentColor = ColorUtilities.RGBtoSSIColor(_advOps.OtherRefTaskShapeColorRGB)
            advOptForm.txtRefTaskText.Text = _advOps.OtherRefTaskText
            advOptForm.cboRefTaskTextAlignment.Text = _advOps.OtherRefTaskTextAlignment

            advOptForm.dtRefMSDate.Value = _advOps.OtherRefMSDate
            advOptForm.cboRefMSShapeStyle.Text = _advOps.OtherRefMSShapeStyle
            advOptForm.numUpDownRefMSRelSize.Value = _advOps.OtherRefMSRelativeSizePercentage
            advOptForm.cpRefMSColor.CurrentColor = ColorUtilities.RGBtoSSIColor(_advOps.OtherRefMSShapeColorRGB)
            advOptForm.txtRefMSText.Text = _advOps.OtherRefMSText
            advOptForm.cboRefMSTextAlignment.Text = _advOps.OtherRefMSTextAlignment
            advOptForm.chkAddRefMSConnectingLine.Checked = _advOps.HasOtherRefMSConnector

            If cboTaskType.Text.ToLower <> "milestone" Then
                advOptForm.chkAddRefMilestone.Checked = False
                advOptForm.grpRefMS.Enabled = False
                advOptForm.grpRefTask.Enabled = True
                advOptForm.chkAddRefTask.Checked = _advOps.HasOtherRefTask
            Else
                advOptForm.chkAddRefTask.Checked = False
                advOptForm.grpRefTask.Enabled = False
                advOptForm.grpRefMS.Enabled = True
                advOptForm.chkAddRefMilestone.Checked = _advOps.HasOtherRefMilestone
            End If

        End If

        advOptForm.TaskType = cboTaskType.Text
        advOptForm.ShowCenteredIn(PresentationPro.PPTWindow)
        _advOps = advOptForm._advancedOps

    End Sub

    ''' <summary>
    ''' The Project-linked dialog receives the current options object and hands back its result,
    ''' which replaces _advOps.
    ''' </summary>
    Private Sub GetMSPEntryAdvancedOps()
        Dim advOptMSPForm As New frmAdvancedTaskOptionsMSPLink

        If _advOps IsNot Nothing Then advOptMSPForm.AdvancedOps = _advOps

        advOptMSPForm.ShowCenteredIn(PresentationPro.PPTWindow)
        _advOps = advOptMSPForm.AdvancedOps

    End Sub

#End Region

#Region "Control Events"

    Private Sub btnMake_Click(sender As Object, e As RoutedEventArgs) Handles btnMake.Click
        MakeTask()
    End Sub

    ''' <summary>
    ''' The category follows the selected project file while the category link is ticked.
    ''' </summary>
    Private Sub cboMSProjectFileNames_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboMSProjectFileNames.SelectionChanged
        If chkLinkToMSPCategory.IsChecked = True Then SetMSPCategoryText()
    End Sub

    Private Sub chkLinkToMSPCategory_Checked(sender As Object, e As RoutedEventArgs) Handles chkLinkToMSPCategory.Checked
        SetMSPCategoryText()
    End Sub

    Private Sub btnWhatsThisMSPCategory_Click(sender As Object, e As RoutedEventArgs) Handles btnWhatsThisMSPCategory.Click
        ' Opens the help topic through the system's default handler for web addresses.
        System.Diagnostics.Process.Start("https://help.example/helpandsuport/pptpro/advanced_import_option__project_field_used_to_match_powerpoint_shapes___for_multiple_projects.htm?ms=AA%3D%3D&st=MA%3D%3D&sct=MA%3D%3D&mw=MjQw")
    End Sub

    ''' <summary>
    ''' Changing the task type rechecks the slide for a legend of that type.
    ''' </summary>
    Private Sub cboTaskType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboTaskType.SelectionChanged
        CheckForLegend()
    End Sub

#End Region
End Class
