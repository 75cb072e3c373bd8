' Fills the timeline and task default-options dialog from the shared defaults in
' Globals.PresentationPro.Defaults and lets the user save changes from it.
' frmTimelineAndTaskDefaultOptions_Load runs the steps in order: it first fills the drop-down
' lists and colour pickers, then copies each defaults group (project import, timeline, task,
' swimlane, progress bar, reference tasks and milestones, status line, advanced) into its
' controls, then lists the saved settings templates. The Accept button checks the input with
' InputIsOkay and, only if that passes, calls a save routine for each group in turn.
Imports System.IO
Imports FentaLin.TaskDefaults
Imports CyraVik.Common.TextServices

Partial Public Class frmTimelineAndTaskDefaultOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The list-filling calls come first so that each combo already holds its choices when a Load
    ''' routine sets its Text. The templates list comes last and reads no other control.
    ''' </summary>
    Private Sub frmTimelineAndTaskDefaultOptions_Load(sender As Object, e As EventArgs)
        ' Must run before the Load routines below, since they set combo Text values that should
        ' match items placed here.
        PopulateComboBoxes()
        LoadColorPickers()
        LoadMSPImportDefaults()
        LoadTimelineDefaults()
        LoadTaskDefaults()
        LoadSwimlaneDefaults()
        LoadProgressBarDefaults()
        LoadRefTaskDefaults()
        LoadRefMSDefaults()
        LoadStatusLineDefaults()
        LoadAdvancedDefaults()
        ' Rebuilds the template list from SettingsTemplate.GetSettingsTemplates, independent of
        ' the defaults loaded above.
        LoadSettingsTemplates()
    End Sub
    ''' <summary>
    ''' Each combo gets its list from a ComboBoxPopulator call, and some lists are reused: one
    ''' text-display list serves the task, summary and milestone text combos, and one text-alignment
    ''' list serves the task and both baseline reference combos. The gridline frequency list depends
    ''' on the timeline format stored in the defaults when the form loads; changing the format combo
    ''' later does not refill it here.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        'MSPImportDefaultSettings combo boxes
        ComboBoxPopulator.PopulateMSPMatchingOptions(Me.cboImportMatchingField)
        ComboBoxPopulator.PopulateMSPTaskTypeFields(Me.cboImportCodingField)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(Me.cboImportTaskText)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(Me.cboImportSummaryText)
        ComboBoxPopulator.PopulateMSPTextDisplayOptions(Me.cboImportMilestoneText)
        ComboBoxPopulator.PopulateMSPPctCompleteOptions(Me.cboImportProgressBarPctCompleteField)
        ComboBoxPopulator.PopulateMSPStartFinishFields(Me.cboImportOtherRefTaskDatesField)
        ComboBoxPopulator.PopulateMSPDateFields(Me.cboImportOtherRefMSDateField)
        'TimelineDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBTimelineFormat(Me.cboTimelineFormat)
        ComboBoxPopulator.PopulateCBQuarterFormat(Me.cboQuarterFormat)
        ComboBoxPopulator.PopulateCBMonthFormat(Me.cboMonthFormat)
        ComboBoxPopulator.PopulateCBDayFormat(Me.cboDayFormat)
        ComboBoxPopulator.PopulateCBHourFormat(Me.cboHourFormat)
        ComboBoxPopulator.PopulateCBMargin(Me.cboLeftMargin)
        ComboBoxPopulator.PopulateCBMargin(Me.cboRightMargin)
        ComboBoxPopulator.PopulateCBMargin(Me.cboTopMargin)
        ' Increment height takes the same choice list as the three margins.
        ComboBoxPopulator.PopulateCBMargin(Me.cboIncrementHeight)
        ComboBoxPopulator.PopulateCBGridHeight(Me.cboGridHeight)
        'TaskDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBTaskType(Me.cboTaskType)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboTaskTextAlignment)
        ComboBoxPopulator.PopulateCBLineStyle(Me.cboGanttLineStyle)
        'populate date format options
        ComboBoxPopulator.PopulateDateFormatShort(Me.cboDisplayDateFormatShort)
        ComboBoxPopulator.PopulateDateFormatDaily(Me.cboDisplayDateFormatDaily)
        ComboBoxPopulator.PopulateDateFormatHourly(Me.cboDisplayDateFormatHourly)
        'SwimlaneDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBFontSize(Me.cboSwimlaneFontSize)
        'ProgressBarDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBProgressBarPosition(Me.cboProgressBarPosition)
        ComboBoxPopulator.PopulatePctCompleteTextAlignment(Me.cboPctCompleteTextAlignment)
        'RefTaskDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBRefTaskShapeStyle(Me.cboBaselineRefTaskShapeStyle)
        ' Same alignment list as the task text alignment combo above.
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboBaselineRefTaskTextAlignment)
        'RefMilestoneDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBRefMSShapeStyle(Me.cboBaselineRefMSShapeStyle)
        ComboBoxPopulator.PopulateCBTextAlignment(Me.cboBaselineRefMSTextAlignment)
        'StatusLineDefaultSettings combo boxes
        ComboBoxPopulator.PopulateCBLineStyle(Me.cboStatusLineStyle)
        'Gridline frequency combo box
        ComboBoxPopulator.PopulateGridlineFrequency(Me.cboGridlineFrequency, Timeline.GetTimelineFormatFromString(Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat))
    End Sub
    ''' <summary>
    ''' Each colour picker is prepared here before any Load routine sets its CurrentColor, so this
    ''' call must stay ahead of those routines.
    ''' </summary>
    Private Sub LoadColorPickers()
        'grid color picker
        WPFHelper.LoadColorPicker(Me.cpGridColor)
        'gantt line color picker
        WPFHelper.LoadColorPicker(Me.cpGanttLineColor)
        'swimlane fill color picker
        WPFHelper.LoadColorPicker(Me.cpSwimlaneFillColor)
        'swimlane outline color picker
        WPFHelper.LoadColorPicker(Me.cpSwimlaneOutlineColor)
        'swimlane font color picker
        WPFHelper.LoadColorPicker(Me.cpSwimlaneFontColor)
        'reference item color pickers
        WPFHelper.LoadColorPicker(Me.cpBLRefTaskColor)
        ' All five reference item pickers, for baseline and other tasks and for baseline, deadline
        ' and other milestones, are prepared the same way.
        WPFHelper.LoadColorPicker(Me.cpOtherRefTaskColor)
        WPFHelper.LoadColorPicker(Me.cpBLRefMSColor)
        WPFHelper.LoadColorPicker(Me.cpDeadlineRefMSColor)
        WPFHelper.LoadColorPicker(Me.cpOtherRefMSColor)
        'progress bar fill color picker
        WPFHelper.LoadColorPicker(Me.cpProgressBarColor)
        'status line color picker
        WPFHelper.LoadColorPicker(Me.cpStatusLineColor)
    End Sub

    ''' <summary>
    ''' Copies the project-import defaults into the import controls, one property per control, with
    ''' no conversion apart from the date-field combo below.
    ''' </summary>
    Private Sub LoadMSPImportDefaults()
        ' The local variable only points at the shared defaults object, and nothing in this
        ' routine writes back to it.
        Dim settings As MSPImportDefaultSettings = Globals.PresentationPro.Defaults.MSPImportDefaults
        Me.cboImportMatchingField.Text = settings.FieldToMatchShapes
        Me.cboImportCodingField.Text = settings.FieldToCodeShapes
        Me.chkImportAddLegends.Checked = settings.AddLegends
        Me.chkImportAddCompleteLegends.Checked = settings.AddTaskAndMilestoneCompleteLegends
        Me.chkImportedItemsAsMilestones.Checked = settings.ImportAsMilestones
        Me.cboMilestoneDate.Text = settings.MilestoneDate
        Me.cboImportTaskText.Text = settings.TaskDisplayText
        Me.cboImportSummaryText.Text = settings.SummaryDisplayText
        Me.cboImportMilestoneText.Text = settings.MilestoneDisplayText
        Me.chkImportAddProgressBars.Checked = settings.AddProgressBars
        Me.cboImportProgressBarPctCompleteField.Text = settings.ProgressBarPctCompleteField
        Me.chkImportAddBaselineRefTasks.Checked = settings.AddBaselineRefTasks
        Me.txtImportBaselineRefTaskText.Text = settings.BaselineRefTaskText
        Me.chkImportAddOtherRefTasks.Checked = settings.AddOtherRefTasks
        ' Two stored fields are joined into one combo entry: a start field A and a finish field B
        ' show as "A/B".
        Me.cboImportOtherRefTaskDatesField.Text = settings.OtherRefTaskStartField & "/" & settings.OtherRefTaskFinishField
        Me.txtImportOtherRefTasksText.Text = settings.OtherRefTaskText
        Me.chkImportAddBaselineRefMSs.Checked = settings.AddBaselineRefMSs
        Me.txtImportBaselineRefMSText.Text = settings.BaselineRefMSText
        Me.chkImportAddDeadlineRefMSs.Checked = settings.AddDeadlineRefMSs
        Me.txtImportDeadlineRefMSText.Text = settings.DeadlineRefMSText
        Me.chkImportAddOtherRefMSs.Checked = settings.AddOtherRefMilestones
        Me.cboImportOtherRefMSDateField.Text = settings.OtherRefMSDateField
        Me.txtImportOtherRefMSText.Text = settings.OtherRefMSText
        ' Clearing the local reference does not affect the shared defaults object it pointed to.
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Fills the timeline section. Colour values are stored as ARGB and go through
    ''' ColorUtilities.ARGBtoSSIColor before they reach a picker.
    ''' </summary>
    Private Sub LoadTimelineDefaults()
        Dim settings As TimelineDefaultSettings = Globals.PresentationPro.Defaults.TimelineDefaults
        Me.cboTimelineFormat.Text = settings.TimelineFormat
        Me.chkAddYearLabels.Checked = settings.AddYearLabels
        Me.cboQuarterFormat.Text = settings.QuarterFormat
        Me.cboMonthFormat.Text = settings.MonthFormat
        Me.cboDayFormat.Text = settings.DayFormat
        Me.cboHourFormat.Text = settings.HourFormat
        Me.cboLeftMargin.Text = settings.LeftMargin
        Me.cboRightMargin.Text = settings.RightMargin
        Me.cboTopMargin.Text = settings.TopMargin
        Me.cboIncrementHeight.Text = settings.IncrementHeight
        Me.chkAddVerticalGrid.Checked = settings.AddVerticalGrid
        Me.cboGridHeight.Text = settings.VerticalGridHeight
        ' The stored frequency is shown by its DescriptionAttr() text, so the entry appears
        ' selected only if the gridline list holds that same text.
        Me.cboGridlineFrequency.Text = settings.GLFrequency.DescriptionAttr()
        'grid color picker
        Me.cpGridColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.GridColorARGB)
        Me.chkContrastingShades.Checked = settings.ContrastingShades
        settings = Nothing
    End Sub
    ''' <summary>
    ''' Fills the task section. The single DisplayGantt flag decides between the Gantt and waterfall
    ''' radio buttons.
    ''' </summary>
    Private Sub LoadTaskDefaults()
        Dim settings As TaskDefaultSettings = Globals.PresentationPro.Defaults.TaskDefaults
        Me.cboTaskType.Text = settings.TaskType
        Me.cboTaskTextAlignment.Text = settings.TextAlignment
        ' Only one button of the pair is set. In WinForms, checking a radio button clears the
        ' others in the same container, so neither one has to be cleared here.
        If settings.DisplayGantt Then
            Me.radGantt.Checked = True
        Else
            Me.radWaterfall.Checked = True
        End If
        Me.cboGanttLineStyle.Text = settings.GanttLineStyle
        'gantt line color picker
        Me.cpGanttLineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.GanttLineColorARGB)
        ' Numeric defaults go straight into the controls' Value properties with no range check in
        ' this routine.
        Me.numGanttLineWidth.Value = settings.GanttLineWidth
        Me.nudTaskTopMargin.Value = settings.TopMargin
        Me.nudTaskHeight.Value = settings.TaskHeight
        Me.chkStartDateLeft.Checked = settings.DisplayStartLeft
        Me.chkStartDateRight.Checked = settings.DisplayStartRight
        Me.chkFinishDateLeft.Checked = settings.DisplayFinishLeft
        Me.chkFinishDateRight.Checked = settings.DisplayFinishRight
        Me.cboDisplayDateFormatShort.Text = settings.ShortDateFormat
        Me.cboDisplayDateFormatDaily.Text = settings.DailyDateFormat
        Me.cboDisplayDateFormatHourly.Text = settings.HourlyDateFormat
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Fills the swimlane section. Three boolean settings, vertical text, gradient fill and
    ''' outline, each choose one button of a radio pair.
    ''' </summary>
    Private Sub LoadSwimlaneDefaults()
        Dim settings As SwimlaneDefaultSettings = Globals.PresentationPro.Defaults.SwimlaneDefaults
        If settings.VerticalText = True Then
            Me.radVerticalText.Checked = True
        Else
            Me.radHorizontalText.Checked = True
        End If
        If settings.Gradient = True Then
            Me.radSwimlaneGradientFill.Checked = True
        Else
            Me.radSwimlaneSolidFill.Checked = True
        End If
        'swimlane fill color picker
        Me.cpSwimlaneFillColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.SwimlaneFillColorARGB)
        If settings.Outline = True Then
            Me.radSwimlaneIncludeOutline.Checked = True
        Else
            Me.radSwimlaneNoOutline.Checked = True
        End If
        'swimlane outline color picker
        Me.cpSwimlaneOutlineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.OutlineColorARGB)
        ' Outline width is loaded whether or not the outline option is on.
        Me.nudSwimlaneOutlineWidth.Value = settings.OutlineWidth
        Me.chkSwimlaneAddTopBevel.Checked = settings.Bevel
        Me.chkSwimlaneAddshadow.Checked = settings.shadow
        'swimlane font color picker
        Me.cpSwimlaneFontColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FontColorARGB)
        Me.cboSwimlaneFontSize.Text = settings.FontSize
        Me.chkSwimlaneBoldFont.Checked = settings.FontBold
        Me.chkSwimlaneItalicFont.Checked = settings.FontItalic
        Me.chkSwimlaneUnderlineFont.Checked = settings.FontUnderline
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Fills the progress bar section: fill colour, position and percent-complete text alignment.
    ''' </summary>
    Private Sub LoadProgressBarDefaults()
        Dim settings As ProgressbarDefaultSettings = Globals.PresentationPro.Defaults.ProgressBarDefaults
        'progress bar fill color picker
        Me.cpProgressBarColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.ProgressBarFillColorARGB)
        Me.cboProgressBarPosition.Text = settings.Position
        Me.cboPctCompleteTextAlignment.Text = settings.TextAlignment
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Reference task defaults are held per TaskReferenceType. The same local variable is used
    ''' first for the Baseline entry and then for the Other entry, and each one fills its own set of
    ''' controls.
    ''' </summary>
    Private Sub LoadRefTaskDefaults()
        'baseline reference task defaults
        Dim settings As RefTaskDefaultSettings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Baseline)
        Me.cboBaselineRefTaskShapeStyle.Text = settings.ShapeStyle
        Me.numBaselineRefTaskRelSize.Value = settings.RelativeSize
        'baseline reference task fill color picker
        Me.cpBLRefTaskColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FillColorARGB)
        Me.cboBaselineRefTaskTextAlignment.Text = settings.TextAlignment
        ' Cleared before the variable is given the Other entry, so the two groups share nothing.
        settings = Nothing
        'other reference task defaults
        settings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Other)
        Me.cboOtherRefTaskShapeStyle.Text = settings.ShapeStyle
        Me.numOtherRefTaskRelSize.Value = settings.RelativeSize
        'other reference task fill color picker
        Me.cpOtherRefTaskColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FillColorARGB)
        Me.cboOtherRefTaskTextAlignment.Text = settings.TextAlignment
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as LoadRefTaskDefaults, with three milestone kinds (Baseline, Deadline, Other)
    ''' and a connecting-line checkbox for each.
    ''' </summary>
    Private Sub LoadRefMSDefaults()
        'baseline reference milestone defaults
        Dim settings As RefMilestoneDefaultSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline)
        Me.cboBaselineRefMSShapeStyle.Text = settings.ShapeStyle
        Me.numBaselineRefMSRelSize.Value = settings.RelativeSize
        'baseline reference milestone fill color picker
        Me.cpBLRefMSColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FillColorARGB)
        Me.cboBaselineRefMSTextAlignment.Text = settings.TextAlignment
        Me.chkAddBaselineRefMSConnectingLine.Checked = settings.AddConnectingLine
        ' Each kind is read fresh from ReferenceMilestoneDefaults by its TaskReferenceType key
        ' before its controls are set.
        settings = Nothing
        'deadline reference milestone defaults
        settings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Deadline)
        Me.cboDeadlineRefMSShapeStyle.Text = settings.ShapeStyle
        Me.numDeadlineRefMSRelSize.Value = settings.RelativeSize
        'deadline reference milestone fill color picker
        Me.cpDeadlineRefMSColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FillColorARGB)
        Me.cboDeadlineRefMSTextAlignment.Text = settings.TextAlignment
        Me.chkAddDeadlineRefMSConnectingLine.Checked = settings.AddConnectingLine
        settings = Nothing
        'other reference milestone defaults
        settings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other)
        Me.cboOtherRefMSShapeStyle.Text = settings.ShapeStyle
        Me.numOtherRefMSRelSize.Value = settings.RelativeSize
        'other reference milestone fill color picker
        Me.cpOtherRefMSColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.FillColorARGB)
        Me.cboOtherRefMSTextAlignment.Text = settings.TextAlignment
        Me.chkAddOtherRefMSConnectingLine.Checked = settings.AddConnectingLine
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Fills the status line section: style, colour converted from ARGB, and the LineWeight value
    ''' shown as the width.
    ''' </summary>
    Private Sub LoadStatusLineDefaults()
        Dim settings As StatusLineDefaultSettings = Globals.PresentationPro.Defaults.StatusLineDefaults
        Me.cboStatusLineStyle.Text = settings.LineStyle
        'status line color picker
        Me.cpStatusLineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(settings.LineColorARGB)
        Me.numStatusLineWidth.Value = settings.LineWeight
        settings = Nothing
    End Sub

    ''' <summary>
    ''' The advanced group has only the auto-shrink flag here.
    ''' </summary>
    Private Sub LoadAdvancedDefaults()
        Dim settings As AdvancedDefaultSettings = Globals.PresentationPro.Defaults.AdvancedDefaults
        Me.chkAutoShrink.Checked = settings.AutoShrink
        settings = Nothing
    End Sub

    ''' <summary>
    ''' Lists each template by file name alone, so the list shows names rather than full paths.
    ''' </summary>
    Private Sub LoadSettingsTemplates()
        'clear the listbox
        Me.lstSettingsTemplates.Items.Clear()
        Dim strTemplateArray As String() = SettingsTemplate.GetSettingsTemplates()
        ' For an empty array UBound returns -1, the loop body never runs and the list stays empty
        ' after the Clear above.
        For i As Integer = 0 To UBound(strTemplateArray)
            ' Directory and extension are dropped, so a path ending in Plan.xml is listed as Plan.
            Me.lstSettingsTemplates.Items.Add(Path.GetFileNameWithoutExtension(strTemplateArray(i)))
        Next
    End Sub

    ''' <summary>
    ''' Closes the dialog without saving. Any control changes not yet accepted are lost.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        'close the form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves only when InputIsOkay succeeds. The save routines then run in this fixed order, and
    ''' the confirmation appears only after all of them return.
    ''' </summary>
    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        ' Validation runs before any save, so a failed check leaves every defaults group as it
        ' was.
        If InputIsOkay() Then
            SaveMSPImportDefaults()
            SaveTimelineDefaults()
            SaveTaskDefaults()
            SaveSwimlaneDefaults()
            SaveProgressBarDefaults()
            SaveRefTaskDefaults()
            SaveRefMSDefaults()
            SaveStatusLineDefaults()
            SaveAdvancedDefaults()
            MsgBox("All default settings have been saved.", vbInformation, "Presentation Professional")
        Else
            ' On failure nothing is saved and the form stays open, so the user can correct the
            ' input and press Accept again.
            MsgBox("Input errors detected, settings could not be saved. Please correct any input errors and try again", vbCritical, "Presentation Professional")
            Exit Sub
        End If
    End Sub

End Class
