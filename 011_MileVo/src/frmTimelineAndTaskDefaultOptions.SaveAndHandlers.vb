' Reads the options dialog's controls, validates them, copies them into the global Defaults object
' and keeps the controls consistent while the user edits them. InputIsOkay is the gate: the Save
' methods convert combo text with CDbl, so they rely on it passing first. Each Save method writes
' one group of defaults, and only the reference task and milestone groups call
' SaveSettingsToRegistry themselves. TextChanged and CheckedChanged handlers colour invalid
' entries and enable or disable dependent controls as the user types. The settings-template
' buttons rebuild the form by calling its Load handler again after a template or the restored
' defaults are applied.
Imports System.IO
Imports System.Runtime.InteropServices
Imports FentaLin
Imports CyraVik.Common.Extensions
Imports CyraVik.Common.FileServices.Framework
Imports CyraVik.Common.Forms
Imports CyraVik.Common.TextServices
Imports CyraVik.WPF.Extended

Partial Public Class frmTimelineAndTaskDefaultOptions
    Inherits System.Windows.Forms.Form

#Region "Variable declarations"

#End Region

#Region "Tab 1: Timeline Defaults"

    ''' <summary>
    ''' Runs every check in turn with no early return, so one call evaluates every listed control.
    ''' Returns True only if none of them fails. The Save methods need this to pass first, because
    ''' they convert several text values with CDbl, which throws on non-numeric text.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim userInputIsOkay As Boolean = True


        ' Validate Import tab options
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportMatchingField, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportCodingField, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportTaskText, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportSummaryText, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportMilestoneText, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportProgressBarPctCompleteField, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportOtherRefTaskDatesField, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboImportOtherRefMSDateField, True) Then
            userInputIsOkay = False
        End If

        'Validate Timeline tab options
        If Not InputValidation.ComboBoxInputIsValidOption(cboTimelineFormat, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboQuarterFormat, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboMonthFormat, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboDayFormat, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboHourFormat, True) Then
            userInputIsOkay = False
        End If
        ' The four margin and height combos accept any numeric text, not only list entries,
        ' because SaveTimelineDefaults converts them with CDbl.
        If Not InputValidation.InputIsNumeric(cboLeftMargin.Text) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.InputIsNumeric(cboRightMargin.Text) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.InputIsNumeric(cboTopMargin.Text) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.InputIsNumeric(cboIncrementHeight.Text) Then
            userInputIsOkay = False
        End If
        ' Grid height passes if its text is either a list option or any number, so a typed value
        ' such as 3.5 is accepted even when it is not in the list.
        If Not InputValidation.ComboBoxInputIsValidOption(cboGridHeight, True) Then
            If Not InputValidation.InputIsNumeric(cboGridHeight.Text) Then
                userInputIsOkay = False
            End If
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboGridlineFrequency, True) Then
            userInputIsOkay = False
        End If

        'Validate Task/Milestone Defaults
        If Not InputValidation.ComboBoxInputIsValidOption(cboTaskType, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboTaskTextAlignment, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboGanttLineStyle, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboDisplayDateFormatShort, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboDisplayDateFormatDaily, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboDisplayDateFormatHourly, True) Then
            userInputIsOkay = False
        End If

        'Validate Swimlane Defaults
        If Not InputValidation.InputIsNumeric(cboSwimlaneFontSize.Text) Then
            userInputIsOkay = False
        Else
            ' Sizes below 1 fail here, such as 0 or 0.5. The TextChanged handler marks
            ' anything below 1 red.
            If CDbl(cboSwimlaneFontSize.Text) < 1 Then
                userInputIsOkay = False
                cboSwimlaneFontSize.BackColor = Drawing.ColorTranslator.FromHtml("#FF9999")
            End If
        End If

        'Validate Progress Bar Defaults
        If Not InputValidation.ComboBoxInputIsValidOption(cboPctCompleteTextAlignment, True) Then
            userInputIsOkay = False
        End If

        ' Validate Reference Defaults
        If Not InputValidation.ComboBoxInputIsValidOption(cboBaselineRefTaskShapeStyle, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboBaselineRefTaskTextAlignment, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboBaselineRefMSShapeStyle, True) Then
            userInputIsOkay = False
        End If
        If Not InputValidation.ComboBoxInputIsValidOption(cboBaselineRefMSTextAlignment, True) Then
            userInputIsOkay = False
        End If

        ' Validate other tab options
        If Not InputValidation.ComboBoxInputIsValidOption(cboStatusLineStyle, True) Then
            userInputIsOkay = False
        End If

        Return userInputIsOkay
    End Function

    ''' <summary>
    ''' Copies the import tab into the MSP import defaults as raw text and check states. Text boxes
    ''' are saved even when their enabling checkbox is unchecked, because disabling a control does
    ''' not clear it.
    ''' </summary>
    Private Sub SaveMSPImportDefaults()
        ' The dates combo holds a start field and a finish field joined by a slash. For example,
        ' "Start1/Finish1" splits into "Start1" at index 0 and "Finish1" at index 1.
        Dim OtherRefTaskDatesFields As String() = Split(cboImportOtherRefTaskDatesField.Text, "/")
        With Globals.PresentationPro.Defaults.MSPImportDefaults
            .FieldToMatchShapes = cboImportMatchingField.Text
            .FieldToCodeShapes = cboImportCodingField.Text
            .AddLegends = chkImportAddLegends.Checked
            .AddTaskAndMilestoneCompleteLegends = chkImportAddCompleteLegends.Checked
            .ImportAsMilestones = chkImportedItemsAsMilestones.Checked
            .MilestoneDate = cboMilestoneDate.Text
            .TaskDisplayText = cboImportTaskText.Text
            .SummaryDisplayText = cboImportSummaryText.Text
            .MilestoneDisplayText = cboImportMilestoneText.Text
            .AddProgressBars = chkImportAddProgressBars.Checked
            .ProgressBarPctCompleteField = cboImportProgressBarPctCompleteField.Text
            .AddBaselineRefTasks = chkImportAddBaselineRefTasks.Checked
            .BaselineRefTaskText = txtImportBaselineRefTaskText.Text
            .AddBaselineRefMSs = chkImportAddBaselineRefMSs.Checked
            .BaselineRefMSText = txtImportBaselineRefMSText.Text
            .AddDeadlineRefMSs = chkImportAddDeadlineRefMSs.Checked
            .DeadlineRefMSText = txtImportDeadlineRefMSText.Text
            .AddOtherRefTasks = chkImportAddOtherRefTasks.Checked
            .OtherRefTaskStartField = OtherRefTaskDatesFields(0)
            .OtherRefTaskFinishField = OtherRefTaskDatesFields(1)
            .OtherRefTaskText = txtImportOtherRefTasksText.Text
            .AddOtherRefMilestones = chkImportAddOtherRefMSs.Checked
            .OtherRefMSDateField = cboImportOtherRefMSDateField.Text
            .OtherRefMSText = txtImportOtherRefMSText.Text
        End With
    End Sub

    ''' <summary>
    ''' Margins and increment height are converted to Double here, which depends on InputIsOkay
    ''' having accepted their text.
    ''' </summary>
    Private Sub SaveTimelineDefaults()
        With Globals.PresentationPro.Defaults.TimelineDefaults
            .TimelineFormat = cboTimelineFormat.Text
            .AddYearLabels = chkAddYearLabels.Checked
            .QuarterFormat = cboQuarterFormat.Text
            .MonthFormat = cboMonthFormat.Text
            .DayFormat = cboDayFormat.Text
            .HourFormat = cboHourFormat.Text
            .LeftMargin = CDbl(cboLeftMargin.Text)
            .RightMargin = CDbl(cboRightMargin.Text)
            .TopMargin = CDbl(cboTopMargin.Text)
            .IncrementHeight = CDbl(cboIncrementHeight.Text)
            .AddVerticalGrid = chkAddVerticalGrid.Checked
            ' Stored as text rather than a number, because InputIsOkay allows either a list option
            ' or a numeric value for this combo.
            .VerticalGridHeight = cboGridHeight.Text
            ' Converts the combo's description text back into a gridline frequency value. The Load
            ' path does the reverse through DescriptionAttr in optionComboBox_TextChanged.
            .GLFrequency = Timeline.GetGridlineFrequencyFromString(cboGridlineFrequency.Text)
            ' Colour pickers report RGB, and the defaults store ARGB, so every colour saved in
            ' this file goes through RGBtoARGB.
            .GridColorARGB = ColorUtilities.RGBtoARGB(cpGridColor.CurrentColor.RGB)
            .ContrastingShades = chkContrastingShades.Checked
        End With
    End Sub
    ''' <summary>
    ''' Saves task and milestone appearance. DisplayGantt comes from the Gantt radio button, and the
    ''' NumericUpDown values are stored as Double.
    ''' </summary>
    Private Sub SaveTaskDefaults()
        With Globals.PresentationPro.Defaults.TaskDefaults
            .TaskType = cboTaskType.Text
            .TextAlignment = cboTaskTextAlignment.Text
            .DisplayGantt = radGantt.Checked
            .GanttLineStyle = cboGanttLineStyle.Text
            .GanttLineColorARGB = ColorUtilities.RGBtoARGB(cpGanttLineColor.CurrentColor.RGB)
            .GanttLineWidth = CDbl(numGanttLineWidth.Value)
            .TopMargin = CDbl(nudTaskTopMargin.Value)
            .TaskHeight = CDbl(nudTaskHeight.Value)
            .DisplayStartLeft = chkStartDateLeft.Checked
            .DisplayStartRight = chkStartDateRight.Checked
            .DisplayFinishLeft = chkFinishDateLeft.Checked
            .DisplayFinishRight = chkFinishDateRight.Checked
            .ShortDateFormat = cboDisplayDateFormatShort.Text
            .DailyDateFormat = cboDisplayDateFormatDaily.Text
            .HourlyDateFormat = cboDisplayDateFormatHourly.Text
        End With
    End Sub
    ''' <summary>
    ''' Saves swimlane styling. FontSize comes from combo text, so this relies on InputIsOkay having
    ''' rejected non-numeric text and sizes below 1.
    ''' </summary>
    Private Sub SaveSwimlaneDefaults()
        With Globals.PresentationPro.Defaults.SwimlaneDefaults
            .VerticalText = radVerticalText.Checked
            .Gradient = radSwimlaneGradientFill.Checked
            .SwimlaneFillColorARGB = ColorUtilities.RGBtoARGB(cpSwimlaneFillColor.CurrentColor.RGB)
            .Outline = radSwimlaneIncludeOutline.Checked
            .OutlineColorARGB = ColorUtilities.RGBtoARGB(cpSwimlaneOutlineColor.CurrentColor.RGB)
            .OutlineWidth = CDbl(nudSwimlaneOutlineWidth.Value)
            .Bevel = chkSwimlaneAddTopBevel.Checked
            .shadow = chkSwimlaneAddshadow.Checked
            .FontColorARGB = ColorUtilities.RGBtoARGB(cpSwimlaneFontColor.CurrentColor.RGB)
            .FontSize = CDbl(cboSwimlaneFontSize.Text)
            .FontBold = chkSwimlaneBoldFont.Checked
            .FontItalic = chkSwimlaneItalicFont.Checked
            .FontUnderline = chkSwimlaneUnderlineFont.Checked
        End With
    End Sub
    ''' <summary>
    ''' Position is not among the combos InputIsOkay checks, although the shared TextChanged handler
    ''' still validates it as the user types.
    ''' </summary>
    Private Sub SaveProgressBarDefaults()
        With Globals.PresentationPro.Defaults.ProgressBarDefaults
            .ProgressBarFillColorARGB = ColorUtilities.RGBtoARGB(cpProgressBarColor.CurrentColor.RGB)
            .Position = cboProgressBarPosition.Text
            .TextAlignment = cboPctCompleteTextAlignment.Text
        End With
    End Sub

    ''' <summary>
    ''' Writes the Baseline and Other reference-task defaults, each kept as a separate entry looked
    ''' up by TaskReferenceType.
    ''' </summary>
    Private Sub SaveRefTaskDefaults()
        With Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Baseline)
            .ShapeStyle = cboBaselineRefTaskShapeStyle.Text
            ' CInt rounds a fractional Value to the nearest integer, with halves going to the even
            ' number, so 2.5 becomes 2.
            .RelativeSize = CInt(numBaselineRefTaskRelSize.Value)
            .FillColorARGB = ColorUtilities.RGBtoARGB(cpBLRefTaskColor.CurrentColor.RGB)
            .TextAlignment = cboBaselineRefTaskTextAlignment.Text
            ' Called after all four properties are set, so the values it writes are the new ones.
            ' Moving it above the assignments would store the old settings.
            .SaveSettingsToRegistry()
        End With
        With Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Other)
            .ShapeStyle = cboOtherRefTaskShapeStyle.Text
            .RelativeSize = CInt(numOtherRefTaskRelSize.Value)
            .FillColorARGB = ColorUtilities.RGBtoARGB(cpOtherRefTaskColor.CurrentColor.RGB)
            .TextAlignment = cboOtherRefTaskTextAlignment.Text
            .SaveSettingsToRegistry()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern as SaveRefTaskDefaults for three milestone reference types. Each also stores
    ''' whether a connecting line is added, and each entry is written separately.
    ''' </summary>
    Private Sub SaveRefMSDefaults()
        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline)
            .ShapeStyle = cboBaselineRefMSShapeStyle.Text
            .RelativeSize = CInt(numBaselineRefMSRelSize.Value)
            .FillColorARGB = ColorUtilities.RGBtoARGB(cpBLRefMSColor.CurrentColor.RGB)
            .TextAlignment = cboBaselineRefMSTextAlignment.Text
            .AddConnectingLine = chkAddBaselineRefMSConnectingLine.Checked
            .SaveSettingsToRegistry()
        End With
        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Deadline)
            .ShapeStyle = cboDeadlineRefMSShapeStyle.Text
            .RelativeSize = CInt(numDeadlineRefMSRelSize.Value)
            .FillColorARGB = ColorUtilities.RGBtoARGB(cpDeadlineRefMSColor.CurrentColor.RGB)
            .TextAlignment = cboDeadlineRefMSTextAlignment.Text
            .AddConnectingLine = chkAddDeadlineRefMSConnectingLine.Checked
            .SaveSettingsToRegistry()
        End With
        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other)
            .ShapeStyle = cboOtherRefMSShapeStyle.Text
            .RelativeSize = CInt(numOtherRefMSRelSize.Value)
            .FillColorARGB = ColorUtilities.RGBtoARGB(cpOtherRefMSColor.CurrentColor.RGB)
            .TextAlignment = cboOtherRefMSTextAlignment.Text
            .AddConnectingLine = chkAddOtherRefMSConnectingLine.Checked
            .SaveSettingsToRegistry()
        End With
    End Sub
    ''' <summary>
    ''' Status line width comes from a NumericUpDown and is stored as a Double line weight.
    ''' </summary>
    Private Sub SaveStatusLineDefaults()
        With Globals.PresentationPro.Defaults.StatusLineDefaults
            .LineStyle = cboStatusLineStyle.Text
            .LineColorARGB = ColorUtilities.RGBtoARGB(cpStatusLineColor.CurrentColor.RGB)
            .LineWeight = CDbl(numStatusLineWidth.Value)
        End With
    End Sub
    Private Sub SaveAdvancedDefaults()
        With Globals.PresentationPro.Defaults.AdvancedDefaults
            .AutoShrink = chkAutoShrink.Checked
        End With
    End Sub

    ''' <summary>
    ''' Shared handler for every option combo. It validates whichever combo raised the event, then
    ''' re-applies rules that depend on the matching-field and timeline-format combos, whichever
    ''' combo changed.
    ''' </summary>
    Private Sub optionComboBox_TextChanged(sender As Object, e As EventArgs) Handles _
        cboImportMatchingField.TextChanged,
        cboImportCodingField.TextChanged,
        cboImportSummaryText.TextChanged,
        cboImportTaskText.TextChanged,
        cboImportMilestoneText.TextChanged,
        cboImportOtherRefMSDateField.TextChanged,
        cboImportOtherRefTaskDatesField.TextChanged,
        cboImportProgressBarPctCompleteField.TextChanged,
        cboTimelineFormat.TextChanged, cboQuarterFormat.TextChanged, cboMonthFormat.TextChanged,
        cboDayFormat.TextChanged, cboHourFormat.TextChanged,
        cboGridlineFrequency.TextChanged,
        cboTaskType.TextChanged, cboGanttLineStyle.TextChanged,
        cboDisplayDateFormatShort.TextChanged, cboDisplayDateFormatDaily.TextChanged,
        cboDisplayDateFormatHourly.TextChanged, cboTaskTextAlignment.TextChanged,
        cboPctCompleteTextAlignment.TextChanged,
        cboProgressBarPosition.TextChanged, cboBaselineRefTaskTextAlignment.TextChanged, cboBaselineRefTaskShapeStyle.TextChanged,
        cboBaselineRefMSTextAlignment.TextChanged, cboBaselineRefMSShapeStyle.TextChanged, cboStatusLineStyle.TextChanged

        ' Validates only the sender. The later checks always read the specific controls they
        ' depend on.
        InputValidation.CheckComboBoxIsValidOption(CType(sender, ComboBox), True)
        ' Case-insensitive containment test. For example, "Task Unique ID" lowers to "task unique
        ' id" and matches, so the coding field and the complete-legends option stay available.
        If cboImportMatchingField.Text.ToLower.Contains("unique id") Then
            Me.cboImportCodingField.Enabled = True
            Me.chkImportAddCompleteLegends.Enabled = True
        Else
            ' For any other matching field, coding is forced to "Auto" and the complete-legends
            ' box is unchecked before being disabled, so a hidden checked state cannot be saved.
            Me.cboImportCodingField.Text = "Auto"
            Me.cboImportCodingField.Enabled = False
            Me.chkImportAddCompleteLegends.Checked = False
            Me.chkImportAddCompleteLegends.Enabled = False
        End If
        ' Gridline choices depend on the timeline format, so the frequency list is rebuilt only
        ' when that combo changes.
        If TryCast(sender, ComboBox).Name = "cboTimelineFormat" Then
            ' Blank format text is skipped, because it cannot be mapped to a timeline format to
            ' build the list from.
            If Not String.IsNullOrWhiteSpace(cboTimelineFormat.Text) Then
                ComboBoxPopulator.PopulateGridlineFrequency(cboGridlineFrequency, Timeline.GetTimelineFormatFromString(cboTimelineFormat.Text))
                ' When the dialog loads, the saved frequency is usually still valid for the
                ' format, so it is restored. Otherwise the first entry of the new list is chosen.
                If Timeline.IsSavedGridlineFrequencyInList(cboGridlineFrequency) Then
                    ' this is when the dialog is shown and the combobox text is set using the Gridline frequency settings
                    cboGridlineFrequency.Text = Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency.DescriptionAttr()
                Else
                    ' Setting the text raises cboGridlineFrequency.TextChanged, which this same
                    ' handler handles, so the new value is validated too.
                    cboGridlineFrequency.Text = cboGridlineFrequency.Items(0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Colours a numeric combo red while its text is not numeric and white otherwise. VB IsNumeric
    ''' treats empty text as non-numeric, so clearing the box turns it red.
    ''' </summary>
    Private Sub numericComboBox_TextChanged(sender As Object, e As EventArgs) Handles cboIncrementHeight.TextChanged, cboTopMargin.TextChanged, cboRightMargin.TextChanged, cboLeftMargin.TextChanged
        If Not IsNumeric(CType(sender, ComboBox).Text) Then
            CType(sender, ComboBox).BackColor = Drawing.ColorTranslator.FromHtml("#FF9999")
            Exit Sub
        End If
        CType(sender, ComboBox).BackColor = Drawing.Color.White
    End Sub
    ''' <summary>
    ''' The percent-complete field only matters when progress bars are imported, so it is enabled
    ''' only while the box is checked. Its text is kept either way.
    ''' </summary>
    Private Sub chkImportAddProgressBars_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddProgressBars.CheckedChanged
        If Not chkImportAddProgressBars.Checked Then
            cboImportProgressBarPctCompleteField.Enabled = False
            Exit Sub
        End If
        cboImportProgressBarPctCompleteField.Enabled = True
    End Sub

    ''' <summary>
    ''' Enables the start/finish field pair and the label text only while other reference tasks are
    ''' imported.
    ''' </summary>
    Private Sub chkImportAddRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddOtherRefTasks.CheckedChanged
        If Not chkImportAddOtherRefTasks.Checked Then
            cboImportOtherRefTaskDatesField.Enabled = False
            txtImportOtherRefTasksText.Enabled = False
            Exit Sub
        End If
        cboImportOtherRefTaskDatesField.Enabled = True
        txtImportOtherRefTasksText.Enabled = True
    End Sub
    ''' <summary>
    ''' Same pairing for other reference milestones: the date field and the label text follow the
    ''' checkbox.
    ''' </summary>
    Private Sub chkImportAddRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddOtherRefMSs.CheckedChanged
        If Not chkImportAddOtherRefMSs.Checked Then
            cboImportOtherRefMSDateField.Enabled = False
            txtImportOtherRefMSText.Enabled = False
            Exit Sub
        End If
        cboImportOtherRefMSDateField.Enabled = True
        txtImportOtherRefMSText.Enabled = True
    End Sub

    ''' <summary>
    ''' Owner-draws each tab header. The selected tab gets a light gray fill with black text, and
    ''' other tabs use the default background and the event's fore colour, with the caption centred
    ''' in the tab rectangle.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim g As Graphics = e.Graphics
        Dim tp As TabPage = TabControl1.TabPages(e.Index)
        Dim br As Brush
        Dim tabRect As Rectangle = TabControl1.GetTabRect(e.Index)

        ' The test is an equality comparison against DrawItemState.Selected rather than a flag
        ' check.
        If (e.State = DrawItemState.Selected) Then
            ' Draw a different background color, and don't paint a focus rectangle.
            br = New SolidBrush(Color.Black)
            g.FillRectangle(Brushes.LightGray, e.Bounds)
        Else
            br = New SolidBrush(e.ForeColor)
            e.DrawBackground()
        End If

        ' A new font, string format and brush are created on each draw and disposed at the end.
        ' Brushes.LightGray is a shared system brush, so it is not disposed.
        Dim f As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim sf As StringFormat = New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        g.DrawString(tp.Text, f, br, tabRect, sf)
        sf.Dispose()
        f.Dispose()
        br.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the examples form centred on this dialog and disposes it once ShowCenteredIn returns.
    ''' </summary>
    Private Sub btnSeeExamples_Click(sender As Object, e As EventArgs) Handles btnSeeExamples.Click
        Dim examples As New frmDisplayExamples
        examples.ShowCenteredIn(Me, True)
        examples.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same red and white colouring as numericComboBox_TextChanged, adding a lower bound
    ''' of 1 on the size.
    ''' </summary>
    Private Sub cboSwimlaneFontSize_TextChanged(sender As Object, e As EventArgs) Handles cboSwimlaneFontSize.TextChanged
        If Not IsNumeric(cboSwimlaneFontSize.Text) Then
            cboSwimlaneFontSize.BackColor = Drawing.ColorTranslator.FromHtml("#FF9999")

            Exit Sub
        End If
        ' Sizes below 1, such as 0 or 0.5, are shown red here. InputIsOkay rejects the same
        ' sizes.
        If CDbl(cboSwimlaneFontSize.Text) < 1 Then
            cboSwimlaneFontSize.BackColor = Drawing.ColorTranslator.FromHtml("#FF9999")
            Exit Sub
        End If
        cboSwimlaneFontSize.BackColor = Drawing.Color.White

    End Sub

    ''' <summary>
    ''' Each of these three handlers ties one reference text box to its checkbox, enabling it only
    ''' while the box is checked. The text itself is kept.
    ''' </summary>
    Private Sub chkImportAddBaselineRefTasks_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddBaselineRefTasks.CheckedChanged
        If chkImportAddBaselineRefTasks.Checked Then
            txtImportBaselineRefTaskText.Enabled = True
        Else
            txtImportBaselineRefTaskText.Enabled = False
        End If
    End Sub

    Private Sub chkImportAddBaselineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddBaselineRefMSs.CheckedChanged
        If chkImportAddBaselineRefMSs.Checked Then
            txtImportBaselineRefMSText.Enabled = True
        Else
            txtImportBaselineRefMSText.Enabled = False
        End If
    End Sub

    Private Sub chkImportAddDeadlineRefMSs_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportAddDeadlineRefMSs.CheckedChanged
        If chkImportAddDeadlineRefMSs.Checked Then
            txtImportDeadlineRefMSText.Enabled = True
        Else
            txtImportDeadlineRefMSText.Enabled = False
        End If
    End Sub


#End Region

#Region "Tab 6: Settings Templates"

    ''' <summary>
    ''' Applies the template selected in the list. With nothing selected, or with no matching file
    ''' on disk, it returns without any message.
    ''' </summary>
    Private Sub btnApplySettingsTemplate_Click(sender As Object, e As EventArgs) Handles btnApplySettingsTemplate.Click
        If lstSettingsTemplates.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim templateName As String = lstSettingsTemplates.SelectedItem.ToString()
        ' Templates live under the install directory. For example, a template named "Weekly"
        ' resolves to InstallDirectory\Settings Templates\Weekly.json.
        Dim templateFile As String = Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates", templateName + ".json")
        If File.Exists(templateFile) Then
            ' Deserialising returns False for a file that is not a valid template, and that result
            ' selects which message is shown.
            If SettingsTemplate.DeSerializeSettingsTemplate(templateFile) Then
                ' Calls the Load handler directly with Nothing arguments, so the controls are
                ' refilled from the defaults the template just replaced.
                frmTimelineAndTaskDefaultOptions_Load(Nothing, Nothing)
                ' Legend types are repopulated on the ribbon so it reflects the applied settings
                ' as well.
                Globals.Ribbons.Ribbon1.PopulateLegendTypes()
                MsgBox($"{templateName} settings have been applied",
                          MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "BRASATEC Presentation Professional")
            Else
                MsgBox("The file selected is not a valid settings template",
                       MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "BRASATEC Presentation Professional")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a template name, and a blank or whitespace result cancels the save. After
    ''' serialising, the list is reloaded so the new template appears.
    ''' </summary>
    Private Sub btnSaveCurrentSettingsToTemplate_Click(sender As Object, e As EventArgs) Handles btnSaveCurrentSettingsToTemplate.Click
        Dim templateName As String = SettingsTemplate.GetValidSettingsTemplateName()
        If String.IsNullOrWhiteSpace(templateName) Then
            Exit Sub
        End If
        SettingsTemplate.SerializeSettings(templateName)
        LoadSettingsTemplates()
    End Sub

    Private Sub btnImportSettingsTemplate_Click(sender As Object, e As EventArgs) Handles btnImportSettingsTemplate.Click
        ' ImportSettingsTemplate returns a tuple whose first item reports success. The template
        ' list is reloaded only when it is True.
        If SettingsTemplate.ImportSettingsTemplate().Item1 Then
            LoadSettingsTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Restores the built-in defaults, then reloads the form and the ribbon legend types the same
    ''' way a template apply does.
    ''' </summary>
    Private Sub btnRestoreDefaultSettings_Click(sender As Object, e As EventArgs) Handles btnRestoreDefaultSettings.Click
        SettingsTemplate.RestorePresentationProDefaultSettings()
        ' Any exception from reloading is caught and ignored, so the confirmation message is shown
        ' either way.
        Try
            frmTimelineAndTaskDefaultOptions_Load(Nothing, Nothing)
            Globals.Ribbons.Ribbon1.PopulateLegendTypes()
        Catch ex As Exception

        End Try


        MsgBox("Presentation Professional has been restored to it's default settings", MsgBoxStyle.Information, "BRASATEC Presentation Professional")
    End Sub

    ''' <summary>
    ''' Passing the templates folder path to Process.Start opens that folder in the Windows shell.
    ''' </summary>
    Private Sub btnOpenSettingsTemplatesLocation_Click(sender As Object, e As EventArgs) Handles btnOpenSettingsTemplatesLocation.Click
        Process.Start(SettingsTemplate.SettingsTemplatesPath)
    End Sub

#End Region

End Class
