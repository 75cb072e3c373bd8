/*
 * Builds a sensitivity-analysis worksheet for one key event from SensitiveTasks, either through
 * EPPlus into an ExcelPackage or through NetOffice automation of an open Excel workbook. Both
 * paths sort the tasks by descending total sensitivity and then by name, and write one row per
 * task under a heading row. When there are enough tasks, each path adds a stacked bar chart on a
 * value axis that is symmetric about zero, with opportunity written as negative values and risk as
 * positive ones. The EPPlus path reads opportunity, risk and total by parsing the label strings
 * with GetNumericValueFromLabel. The automation path uses the day values directly and adds three
 * text columns of '|' characters that act as in-cell bars.
 */
using net = NetOffice.ExcelApi;
using NetOffice.ExcelApi.Enums;
using CyraVik.Common.EPPlusExcelUtilities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using epp = OfficeOpenXml;
using epp_chart = OfficeOpenXml.Drawing.Chart;
using epp_drawing = OfficeOpenXml.Drawing;
using epp_style = OfficeOpenXml.Style;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// Result for one key event; the constructor hands the event to the base class, which exposes
    /// it as KeyEvent for the chart titles and the sheet name.
    /// </summary>
    public class KeyEventSensitivityResult : KeyEventResultsBase
    {
        /// <summary>
        /// Starts as an empty collection, so both exports write only the heading row unless tasks
        /// are added or the collection is replaced.
        /// </summary>
        private ObservableCollection<NetworkTaskSensitivityInfo> _sensitiveTasks = new ObservableCollection<NetworkTaskSensitivityInfo>();

        public ObservableCollection<NetworkTaskSensitivityInfo> SensitiveTasks
        {
            get
            {
                return _sensitiveTasks;
            }

            set
            {
                SetProperty(ref _sensitiveTasks, value);
            }
        }

        public KeyEventSensitivityResult(KeyEventActivity keyEvent)
            : base(keyEvent)
        {
        }

        public void ExportToExcelEPPlus(epp.ExcelPackage package)
        {
            // The sheet name is fixed, so the package must not already hold a sheet called
            // "Sensitivity Analysis"; EPPlus rejects duplicate sheet names.
            epp.ExcelWorksheet worksheet = package.Workbook.Worksheets.Add("Sensitivity Analysis");
            // Sorts highest total first and breaks ties by name: totals 8 (B), 8 (A) and 5 come
            // out as A, B, then the 5. The chart categories follow this row order.
            List<NetworkTaskSensitivityInfo> items = SensitiveTasks.OrderByDescending(t => t.TotalSensitivity).ThenBy(t => t.Name).ToList();

            // Headings.
            worksheet.Cells[1, 1].Value = "Sensitive Task UID";
            worksheet.Cells[1, 2].Value = "Sensitive Task Name";
            worksheet.Cells[1, 3].Value = "Event Finish BC";
            worksheet.Cells[1, 4].Value = "Event Finish WC";
            worksheet.Cells[1, 5].Value = "Opportunity to Accelerate";
            worksheet.Cells[1, 6].Value = "Risk of Delay";
            worksheet.Cells[1, 7].Value = "Total Sensitivity";

            // The current culture's short date pattern becomes the Excel number format, so the two
            // finish dates display as short dates in the exporting culture.
            string datePattern = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            int maxSensitivity = 0;

            // Data.
            for (int i = 0; i < items.Count; i++)
            {
                NetworkTaskSensitivityInfo item = items[i];
                // Row 1 holds the headings and EPPlus cell indexes are 1-based, so item 0 goes to
                // row 2.
                int row = i + 2;

                worksheet.Cells[row, 1].Value = item.NetworkTask.UniqueID;
                worksheet.Cells[row, 2].Value = item.Name;
                worksheet.Cells[row, 3].Value = item.KeyEventFinishWhenOnBestCaseDuration;
                worksheet.Cells[row, 3].Style.Numberformat.Format = datePattern;
                worksheet.Cells[row, 4].Value = item.KeyEventFinishWhenOnWorstCaseDuration;
                worksheet.Cells[row, 4].Style.Numberformat.Format = datePattern;

                // Opportunity is negated so that its stacked bar extends left of zero while risk
                // extends right; a label of "3.5 days" is written as -3.5.
                worksheet.Cells[row, 5].Value = -GetNumericValueFromLabel(item.OpportunityLabel);
                worksheet.Cells[row, 6].Value = GetNumericValueFromLabel(item.RiskLabel);

                double totalSensitivity = GetNumericValueFromLabel(item.TotalSensitivityLabel);
                worksheet.Cells[row, 7].Value = totalSensitivity;

                if (maxSensitivity < totalSensitivity)
                {
                    // The stored value is rounded up, so a total of 4.2 records 5; the comparison
                    // uses the unrounded total.
                    maxSensitivity = (int)Math.Ceiling(totalSensitivity);
                }
            }

            // With no items lastRow is 1, leaving only the heading row, which the guards below
            // check for.
            int lastRow = items.Count + 1;

            // Formatting for headings.
            using (var headerCells = worksheet.Cells[1, 1, 1, 9])
            {
                // Styles the heading cells in columns A through I; the chart is positioned to the
                // right of this range.
                headerCells.Style.Font.Bold = true;
                headerCells.Style.Fill.PatternType = epp_style.ExcelFillStyle.Solid; // Required for background color to display
                headerCells.Style.Fill.BackgroundColor.SetColor(Color.FromArgb(0x9B, 0xC2, 0xE6));
                headerCells.Style.HorizontalAlignment = epp_style.ExcelHorizontalAlignment.Center;
                headerCells.Style.VerticalAlignment = epp_style.ExcelVerticalAlignment.Center;
                headerCells.Style.WrapText = true;
            }

            // Data formatting.
            if (lastRow >= 2)
            {
                // The filter and borders are applied only when at least one data row exists, and
                // they span the heading row together with the data rows.
                worksheet.Cells[1, 1, lastRow, 9].AutoFilter = true;

                var boxTheseCells = worksheet.Cells[1, 1, lastRow, 9];
                boxTheseCells.Style.Border.Top.Style = epp_style.ExcelBorderStyle.Thin;
                boxTheseCells.Style.Border.Bottom.Style = epp_style.ExcelBorderStyle.Thin;
                boxTheseCells.Style.Border.Left.Style = epp_style.ExcelBorderStyle.Thin;
                boxTheseCells.Style.Border.Right.Style = epp_style.ExcelBorderStyle.Thin;

                worksheet.Cells[2, 1, lastRow, 9].Style.VerticalAlignment = epp_style.ExcelVerticalAlignment.Top;
            }

            // Freezes everything above row 2 and no columns, so the heading row stays visible
            // while scrolling.
            worksheet.View.FreezePanes(2, 1);  // Keep headings in view.

            // Size the columns to display data.
            if (worksheet.Dimension != null)
            {
                // Dimension is the used range and is null for a sheet with no cells; AutoFit is
                // applied after all values are written so that widths match the content.
                worksheet.Cells[worksheet.Dimension.Address].AutoFitColumns();
            }

            // Add a chart.
            if (items.Count > 0)
            {
                const string ChartName = "SensitivityAnalysisChart";
                // The stacked bar type draws horizontal bars, with the two series stacked on each
                // category; the cast is needed because AddChart returns the general chart type.
                epp_chart.ExcelBarChart chart = worksheet.Drawings.AddChart(ChartName, epp_chart.eChartType.BarStacked) as epp_chart.ExcelBarChart;
                // EPPlus takes a zero-based row and column here, so the chart's top-left corner
                // sits at the second row, eleventh column (K).
                chart.SetPosition(1, 0, 10, 0); // Offset params are excluded because page layout is not important here.
                // The width and height are in pixels.
                chart.SetSize(900, 900);

                chart.Title.Text = "Sensitivity Analysis - " + KeyEvent.Name;

                // Task names in column B become the categories, and opportunity (E) and risk (F)
                // become the values; the chart refers to these cells rather than holding copies of
                // the numbers.
                var taskNames = worksheet.Cells[2, 2, lastRow, 2];
                var opportunityData = worksheet.Cells[2, 5, lastRow, 5];
                var riskData = worksheet.Cells[2, 6, lastRow, 6];

                // Because opportunity values are negative, the opportunity series stacks left of
                // zero and the risk series stacks right of it.
                var opportunitySeries = chart.Series.Add(opportunityData, taskNames);
                opportunitySeries.Header = "Opportunity";
                opportunitySeries.Fill.Color = Color.DodgerBlue;

                var riskSeries = chart.Series.Add(riskData, taskNames);
                riskSeries.Header = "Risk";
                riskSeries.Fill.Color = Color.Red;

                // GapWidth is the space between bars as a percentage of the bar width.
                chart.GapWidth = 50;

                // Calling Max is only done inside the items.Count > 0 guard, because Max throws on
                // an empty sequence. With opportunity 2.3 and risk 4.1, the larger value rounds up
                // to 5, so the axis runs from -5 to 5. The floor of 1 keeps the minimum and
                // maximum apart when every value is zero.
                double maxValue = Math.Ceiling(Math.Max(items.Max(t => Math.Abs(t.OpportunityDays)), items.Max(t => Math.Abs(t.RiskDays))));
                if (maxValue < 1)
                {
                    maxValue = 1;
                }

                chart.XAxis.MinValue = -maxValue;
                chart.XAxis.MaxValue = maxValue;
                // The positive and negative sections are identical and carry no minus sign, so -3
                // on the opportunity side is labelled 3.
                chart.XAxis.Format = "#,##0;#,##0"; // Always show as positive integer.

                chart.YAxis.LabelPosition = epp_chart.eTickLabelPosition.Low; // Horizontal text on left.
                // MinMax orientation plots the categories in sheet order, starting from the axis
                // origin.
                chart.YAxis.Orientation = epp_chart.eAxisOrientation.MinMax;

                chart.Legend.Position = epp_chart.eLegendPosition.Bottom;
            }
        }

        /// <summary>
        /// Automation counterpart of ExportToExcelEPPlus; it does nothing when there is no workbook
        /// or no Application behind it.
        /// </summary>
        public void AddResultsAsNewWorksheetInSpreadsheet(net.Workbook xlBook)
        {
            if (xlBook == null || xlBook.Application == null)
            {
                return;
            }

            net.Worksheet worksheet = null;

            try
            {
                // NetOffice returns the added sheet as an object, so it has to be cast.
                worksheet = (net.Worksheet)xlBook.Worksheets.Add();
                // The set is built after the new sheet is added, so it also contains the new
                // sheet's default name; MakeSafeWorksheetName receives every current tab name.
                HashSet<string> existingTabNames = new HashSet<string>(xlBook.Worksheets.Cast<net.Worksheet>().Select(x => x.Name));

                // Excel limit is 31 characters.
                worksheet.Name = BRASATECExcelHelper.MakeSafeWorksheetName(KeyEvent.ToString(), existingTabNames);

                // Uses the same ordering as the EPPlus export: descending total sensitivity, then
                // name.
                List<NetworkTaskSensitivityInfo> items = SensitiveTasks.OrderByDescending(t => t.TotalSensitivity).ThenBy(t => t.Name).ToList();

                worksheet.Cells[1, 1].Value = "Sensitive Task UID";
                worksheet.Cells[1, 2].Value = "Sensitive Task Name";
                worksheet.Cells[1, 3].Value = "Event Finish BC";
                worksheet.Cells[1, 4].Value = "Event Finish WC";
                worksheet.Cells[1, 5].Value = "Opportunity";
                worksheet.Cells[1, 6].Value = "Risk";
                worksheet.Cells[1, 7].Value = "Total Sensitivity";
                worksheet.Cells[1, 8].Value = "Total";
                worksheet.Cells[1, 9].Value = "Opportunity";
                worksheet.Cells[1, 10].Value = "Risk";

                string datePattern = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;

                // Values are collected into one 2-D array and written with a single Range
                // assignment, which avoids a separate cross-process COM call for every cell.
                var data = new object[items.Count, 10];

                for (int i = 0; i < items.Count; i++)
                {
                    NetworkTaskSensitivityInfo item = items[i];

                    // Each day is ten '|' characters. For example, 1.26 days gives 12.6, which
                    // rounds to 13. Math.Round uses banker's rounding by default, so 0.25 days
                    // gives 2.5, which rounds to 2.
                    int opportunityBarLength = (int)Math.Round(Math.Abs(item.OpportunityDays) * 10, 0);
                    int riskBarLength = (int)Math.Round(Math.Abs(item.RiskDays) * 10, 0);
                    // The combined column concatenates the opportunity bar followed by the risk
                    // bar, which the colouring loop below relies on.
                    int totalBarLength = opportunityBarLength + riskBarLength;

                    data[i, 0] = item.NetworkTask.UniqueID;
                    data[i, 1] = item.Name;
                    data[i, 2] = item.KeyEventFinishWhenOnBestCaseDuration;
                    data[i, 3] = item.KeyEventFinishWhenOnWorstCaseDuration;
                    // Opportunity is negated as in the EPPlus export, but here it is taken from
                    // OpportunityDays rather than parsed from a label.
                    data[i, 4] = -item.OpportunityDays;
                    data[i, 5] = item.RiskDays;
                    data[i, 6] = item.TotalSensitivityDays;

                    // Bar charts.
                    data[i, 7] = new string('|', totalBarLength);
                    data[i, 8] = new string('|', opportunityBarLength);
                    data[i, 9] = new string('|', riskBarLength);
                }

                // With no items the target range would run from row 2 to row 1 and the array would
                // be empty, so the write is skipped.
                if (items.Count > 0)
                {
                    worksheet.Range(worksheet.Cells[2, 1], worksheet.Cells[items.Count + 1, 10]).Value = data;
                    // Columns C and D hold the best- and worst-case finish dates.
                    worksheet.Range(worksheet.Cells[2, 3], worksheet.Cells[items.Count + 1, 4]).NumberFormat = datePattern;
                }

                int lastRow = items.Count + 1;

                // Headings
                var headerCells = worksheet.Range(worksheet.Cells[1, 1], worksheet.Cells[1, 10]);
                headerCells.Font.Bold = true;
                headerCells.HorizontalAlignment = NetOffice.ExcelApi.Enums.XlHAlign.xlHAlignCenter;
                headerCells.VerticalAlignment = NetOffice.ExcelApi.Enums.XlVAlign.xlVAlignCenter;

                // Excel expects OLE (BGR) colour integers, so ColorTranslator.ToOle converts each
                // System.Drawing colour.
                headerCells.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(0x9B, 0xC2, 0xE6));

                // Everything.
                net.Range boxTheseCells = worksheet.Range(worksheet.Cells[1, 1], worksheet.Cells[lastRow, 7]);
                // Full cell borders cover only columns A through G; the bar columns H through J
                // get outline borders separately.
                boxTheseCells.Borders.LineStyle = XlLineStyle.xlContinuous;

                if (items.Count > 0)
                {
                    // Bar charts, adjust locations for autofit.
                    var barChartCells = worksheet.Range(worksheet.Cells[2, 8], worksheet.Cells[lastRow, 10]);
                    // The bar columns use the Playbill font, which sets how wide each '|' is and
                    // therefore the widths that AutoFit produces later.
                    barChartCells.Font.Name = "Playbill";

                    barChartCells.Interior.Color = ColorTranslator.ToOle(Color.FromArgb(0xB9, 0xD4, 0xED));

                    // New bar centered at zero.
                    worksheet.Range(worksheet.Cells[1, 8], worksheet.Cells[lastRow, 8]).BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin);
                    worksheet.Range(worksheet.Cells[2, 8], worksheet.Cells[lastRow, 8]).HorizontalAlignment = NetOffice.ExcelApi.Enums.XlHAlign.xlHAlignCenter;

                    // Bar for the task opportunity factor.
                    worksheet.Range(worksheet.Cells[1, 9], worksheet.Cells[lastRow, 9]).BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin);
                    var opportunity = worksheet.Range(worksheet.Cells[2, 9], worksheet.Cells[lastRow, 9]);
                    // Opportunity bars are right-aligned and risk bars left-aligned, so the two
                    // columns read as one bar extending both ways from their shared border.
                    opportunity.HorizontalAlignment = NetOffice.ExcelApi.Enums.XlHAlign.xlHAlignRight;
                    opportunity.Font.Color = ColorTranslator.ToOle(Color.Blue);

                    // Bar for the task risk factor.
                    worksheet.Range(worksheet.Cells[1, 10], worksheet.Cells[lastRow, 10]).BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin);
                    var risks = worksheet.Range(worksheet.Cells[2, 10], worksheet.Cells[lastRow, 10]);
                    risks.HorizontalAlignment = NetOffice.ExcelApi.Enums.XlHAlign.xlHAlignLeft;
                    risks.Font.Color = ColorTranslator.ToOle(Color.Red);
                }

                // Set the colors for the bar charts.
                for (int i = 0; i < items.Count; i++)
                {
                    // The bar lengths are recomputed with the same formula as the first loop. If
                    // the two formulas differed, the colour runs would no longer line up with the
                    // characters in column 8.
                    NetworkTaskSensitivityInfo item = items[i];
                    int row = i + 2;

                    int opportunityBarLength = (int)Math.Round(Math.Abs(item.OpportunityDays) * 10, 0);
                    int riskBarLength = (int)Math.Round(Math.Abs(item.RiskDays) * 10, 0);

                    net.Range cell = worksheet.Cells[row, 8];

                    if (opportunityBarLength > 0)
                    {
                        // Characters is 1-based. With an opportunity bar of 13 and a risk bar of
                        // 7, characters 1 to 13 turn blue and characters 14 to 20 turn red.
                        cell.Characters(1, opportunityBarLength).Font.Color = ColorTranslator.ToOle(Color.Blue);
                    }

                    if (riskBarLength > 0)
                    {
                        cell.Characters(opportunityBarLength + 1, riskBarLength).Font.Color = ColorTranslator.ToOle(Color.Red);
                    }
                }

                // Physically resize columns to show the stuffs.
                worksheet.Range(worksheet.Cells[1, 1], worksheet.Cells[lastRow, 10]).Columns.AutoFit();
                // This runs after AutoFit, so column B keeps a fixed width of 40 regardless of how
                // long the names are.
                worksheet.Columns["B"].ColumnWidth = 40;

                // The chart is added only when there are more than two tasks; this also keeps the
                // Max calls below away from an empty list.
                if (items.Count > 2)
                {
                    // Determine the location for the chart.
                    net.Range chartHeightCells = worksheet.Range(worksheet.Cells[1, 1], worksheet.Cells[25, 1]);

                    // Add the chart.
                    // Stacked bar type chart.   https://www.office-cn.net/excelapi/xlcharttype-enumeration-excel.htm
                    var chart = ((net.ChartObjects)worksheet.ChartObjects()).Add((double)boxTheseCells.Width, 0, (double)boxTheseCells.Width, (double)chartHeightCells.Height).Chart;
                    chart.ChartType = NetOffice.ExcelApi.Enums.XlChartType.xlBarStacked;

                    // Set the source data for the bar graphs.
                    net.Range sourceData = worksheet.Range("B1:B" + lastRow.ToString() + ",E1:F" + lastRow.ToString());
                    // The union B:B plus E:F includes row 1, so column B supplies the categories
                    // and columns E and F supply series 1 and series 2 in that order.
                    chart.SetSourceData(sourceData);

                    // Chart formatting to improve appearance of Excel output. https://www.excelcharts.com/undocumented-features/5-001-chart-styles-for-excel/
                    chart.HasTitle = true;
                    chart.ChartTitle.Text = "Sensitivity Analysis - " + KeyEvent.Name;
                    chart.ChartStyle = 303;

                    // Format the series.
                    var opportunitySeries = (net.Series)chart.FullSeriesCollection(1);
                    opportunitySeries.Name = "Opportunity";

                    var riskSeries = (net.Series)chart.FullSeriesCollection(2);
                    riskSeries.Name = "Risk";

                    // Color each series.
                    opportunitySeries.Format.Fill.Visible = NetOffice.OfficeApi.Enums.MsoTriState.msoTrue;
                    opportunitySeries.Format.Fill.ForeColor.RGB = ColorTranslator.ToOle(Color.DodgerBlue);
                    opportunitySeries.Format.Fill.Transparency = 0.0f;
                    opportunitySeries.Format.Fill.Solid();

                    riskSeries.Format.Fill.Visible = NetOffice.OfficeApi.Enums.MsoTriState.msoTrue;
                    riskSeries.Format.Fill.ForeColor.RGB = ColorTranslator.ToOle(Color.Red);
                    riskSeries.Format.Fill.Transparency = 0.0f;
                    riskSeries.Format.Fill.Solid();

                    // This works like nothing else!
                    var barChartGroup = (net.ChartGroup)chart.ChartGroups(1);
                    // Gap width is set on the chart group, not on the chart itself.
                    barChartGroup.GapWidth = 50;

                    // Uses the same symmetric axis rule as the EPPlus export: the largest absolute
                    // day value rounded up, with a minimum of 1.
                    double maxValue = Math.Ceiling(Math.Max(items.Max(t => Math.Abs(t.OpportunityDays)), items.Max(t => Math.Abs(t.RiskDays))));
                    if (maxValue < 1)
                    {
                        maxValue = 1;
                    }

                    net.Axis xAxis = chart.Axes(NetOffice.ExcelApi.Enums.XlAxisType.xlValue, NetOffice.ExcelApi.Enums.XlAxisGroup.xlPrimary) as net.Axis;
                    xAxis.MinimumScale = -maxValue;
                    xAxis.MaximumScale = maxValue;
                    xAxis.TickLabels.NumberFormat = "#,##0;#,##0";

                    net.Axis yAxis = chart.Axes(NetOffice.ExcelApi.Enums.XlAxisType.xlCategory, NetOffice.ExcelApi.Enums.XlAxisGroup.xlPrimary) as net.Axis;
                    yAxis.TickLabelPosition = XlTickLabelPosition.xlTickLabelPositionLow; // Horizontal text on left.
                    // Bar charts draw the first category at the bottom by default; reversing the
                    // order puts the first sheet row, the highest total, at the top.
                    yAxis.ReversePlotOrder = true; // Reverse display order.

                    chart.Legend.Position = XlLegendPosition.xlLegendPositionBottom;
                }
            }
            catch
            {
                // Any failure inside the block surfaces as a new plain Exception without the
                // original as its inner exception. A worksheet that was already added stays in the
                // workbook.
                throw new Exception();
            }
        }

        /// <summary>
        /// Reads the leading optionally negative decimal from a label such as "3.5 days". Anything
        /// else returns 0. double.Parse uses the current culture, which also wrote the label.
        /// </summary>
        private double GetNumericValueFromLabel(string label)
        {
            // Captures an optional minus sign, digits and an optional '.' or ',' fraction, and
            // ignores whatever follows. A leading "+" fails the match and gives 0. Under a culture
            // that uses '.' as the decimal separator, a captured "2,5" is parsed as 25 because the
            // comma is read as a group separator.
            Match m = Regex.Match(label, @"^\s*(-?\d+(?:[.,]\d+)?)\s*(.*)$");
            if (m.Success)
            {
                return double.Parse(m.Groups[1].Value);
            }

            // Not sure what else to do with the data at this point.
            return 0.0;
        }
    }
}
