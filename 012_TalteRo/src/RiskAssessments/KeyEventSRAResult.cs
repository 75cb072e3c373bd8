/*
 * Turns a focus event's tally of simulated finish dates into a probability table with a mean and
 * standard deviation, then writes it to an EPPlus worksheet with a summary block, a styled table
 * and a chart. FromKeyEvent is the only way to create one, and the constructor computes all
 * statistics at once from KeyEvent.DatesHit, so later changes to that dictionary show only in a
 * newly built result. AddSRAWorksheetToPackage lays out fixed rows, and the table's formula
 * depends on those positions.
 */
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using OfficeOpenXml.Table;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

namespace TalteRo.RiskAssessments
{
    public partial class KeyEventSRAResult : KeyEventResultsBase
    {
        private ObservableCollection<KeyEventHitDateInfo> _hitDatesInfo = new ObservableCollection<KeyEventHitDateInfo>();

        public ObservableCollection<KeyEventHitDateInfo> HitDatesInfo
        {
            get => _hitDatesInfo;
            set => SetProperty(ref _hitDatesInfo, value);
        }

        public bool IncludesRisksAndOpps { get; set; }
        public DateTime Mean { get; private set; }
        public TimeSpan StandardDeviation { get; private set; }

        private KeyEventSRAResult(KeyEventActivity keyEvent, int totalIterationsRun, bool includesRisksAndOpps) 
            : base (keyEvent)
        {
            IncludesRisksAndOpps = includesRisksAndOpps;
            SetHitDateInfo(totalIterationsRun);
        }

        private void SetHitDateInfo(int totalIterationsRun)
        {
            // Requires a non-null key event, since DatesHit is read without a check.
            HitDatesInfo.Clear();

            // With no hits the table stays empty and Mean and StandardDeviation keep their
            // defaults, which the worksheet shows as a blank mean and 0.00 days.
            if (KeyEvent.DatesHit.Count == 0)
            {
                return;
            }

            double cumlHitDate = 0;

            // Sorting by date turns the running sum into a cumulative probability: hits of 2, 5
            // and 3 out of 10 iterations give 0.2, 0.7 and 1.0.
            foreach (var dateHit in KeyEvent.DatesHit.OrderBy(x => x.Key))
            {
                var info = new KeyEventHitDateInfo
                {
                    HitDate = dateHit.Key,
                    Occurances = dateHit.Value
                };

                // Divides by every iteration run, so when some iterations hit no date the last
                // cumulative value stays below 1.
                info.OccurancePercentage = (double)info.Occurances / totalIterationsRun;
                cumlHitDate += info.OccurancePercentage;
                info.CumulativePercentage = cumlHitDate;

                HitDatesInfo.Add(info);
            }

            // Weighted-average tick offset for the mean (fractional ticks discarded by the cast).
            double totalHits = HitDatesInfo.Sum(x => (double)x.Occurances);
            // Example: 3 hits on day A and 1 hit four days later give (3×0 + 1×4) / 4, a mean one
            // day after A.
            double averageTicks = HitDatesInfo.Sum(x => (double)x.HitDate.Ticks * (double)x.Occurances) / totalHits;
            // Mean is divided by the total hit count, so missed iterations do not shift it.
            Mean = new DateTime((long)averageTicks);

            // Occurrence-weighted variance in ticks.
            double squaredDifference = HitDatesInfo.Sum(x => Math.Pow(x.HitDate.Ticks - averageTicks, 2) * x.Occurances) / totalHits;
            // Population standard deviation in ticks, truncated to whole ticks by the cast.
            double stdDeviation = Math.Sqrt(squaredDifference);
            StandardDeviation = TimeSpan.FromTicks((long)stdDeviation);
        }

        /// <summary>
        /// Adds a worksheet to the passed in <see cref="ExcelPackage"/> representing an SRA result.
        /// </summary>
        public ExcelWorksheet AddSRAWorksheetToPackage(ExcelPackage package, int iterations)
        {
            if (package == null)
            {
                throw new ArgumentNullException(nameof(package));
            }

            // Collects the sheet names already in the workbook and passes them to the name helper
            // along with the event's ID and name.
            var existingNames = new HashSet<string>(
                package.Workbook.Worksheets.Select(x => x.Name));

            string safeSheetName = CyraVik.Common.EPPlusExcelUtilities.BRASATECExcelHelper.MakeSafeWorksheetName(KeyEvent.ToString(), existingNames);
            var ws = package.Workbook.Worksheets.Add(safeSheetName);
            ws.View.ShowGridLines = false;

            int row = 1;

            // Branded title bar merged across columns A-E.
            ws.Cells[row, 1].Value = $"SRA Focus Event: {ToString()}";
            ws.Cells[$"A{row}:E{row}"].Merge = true;
            ws.Cells[row, 1].Style.VerticalAlignment = ExcelVerticalAlignment.Center;
            ws.Cells[row, 1].Style.Font.Size = 16;
            ws.Cells[row, 1].Style.Font.Bold = true;
            ws.Cells[row, 1].Style.Font.Color.SetColor(Color.White);
            ws.Cells[row, 1].Style.Fill.PatternType = ExcelFillStyle.Solid;
            ws.Cells[row, 1].Style.Fill.BackgroundColor.SetColor(Color.FromArgb(31, 78, 121));
            ws.Row(1).Height = 26;

            // Leaves row 2 blank; the summary block starts at row 3, which the StyleMetricBlock
            // range assumes.
            row += 2;

            // Metadata + summary block, each number in its own labeled cell.
            ws.Cells[row, 1].Value = "Iterations";
            ws.Cells[row, 2].Value = iterations;

            row++;
            ws.Cells[row, 1].Value = "Includes Risks/Opportunities?";
            ws.Cells[row, 2].Value = IncludesRisksAndOpps ? "Yes" : "No";
            ws.Cells[row, 2].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;

            row++;
            // AddKeyEventDateInfo advances row itself, so no row++ follows; the current finish
            // lands in B5, the cell the variance formula reads.
            AddKeyEventDateInfo(ws, ref row, "Current Finish", KeyEvent.OriginalFinish);

            ws.Cells[row, 1].Value = "Mean Date";
            // An unset mean writes an empty cell instead of the year 0001.
            ws.Cells[row, 2].Value = Mean == default ? null : (object)Mean.Date;
            ws.Cells[row, 2].Style.Numberformat.Format = "yyyy-mm-dd";

            row++;
            ws.Cells[row, 1].Value = "Standard Deviation";
            // Written as a number of days so Excel can format it; for example, 36 hours shows as
            // 1.50 days.
            ws.Cells[row, 2].Value = StandardDeviation.TotalDays;
            ws.Cells[row, 2].Style.Numberformat.Format = "0.00 \"days\"";

            // Styles A3 through the standard deviation row as one bordered block.
            StyleMetricBlock(ws.Cells[3, 1, row, 2]);

            // Leaves one blank row before the table header.
            row += 2;
            const int lastColumn = 5;

            int headerRow = row;
            ws.Cells[headerRow, 1].Value = "SRA Date";
            ws.Cells[headerRow, 2].Value = "Occurrences";
            ws.Cells[headerRow, 3].Value = "% Probability";
            ws.Cells[headerRow, 4].Value = "% Cumulative Probability";
            ws.Cells[headerRow, 5].Value = "Variance to Current Finish";
            StyleHeader(ws.Cells[headerRow, 1, headerRow, lastColumn]);

            int lastRow = headerRow;
            // HitDatesInfo is already in date order from SetHitDateInfo; sorting again keeps the
            // sheet in order if the collection is replaced through its setter.
            foreach (var dateHitInfo in HitDatesInfo.OrderBy(x => x.HitDate))
            {
                lastRow++;
                ws.Cells[lastRow, 1].Value = dateHitInfo.HitDate.ToString("yyyy-MM-dd");
                ws.Cells[lastRow, 2].Value = dateHitInfo.Occurances;
                ws.Cells[lastRow, 3].Value = dateHitInfo.OccurancePercentage;
                ws.Cells[lastRow, 4].Value = dateHitInfo.CumulativePercentage;
                // Difference between the current finish (B5) and this SRA date.
                ws.Cells[lastRow, 5].Formula = $"=B$5-A{lastRow}";

                ws.Cells[lastRow, 1].Style.Numberformat.Format = "yyyy-mm-dd";
                ws.Cells[lastRow, 3].Style.Numberformat.Format = "0.00%";
                ws.Cells[lastRow, 4].Style.Numberformat.Format = "0.00%";
                // Format 0 shows the variance as whole days, positive when the SRA date falls
                // before the current finish.
                ws.Cells[lastRow, 5].Style.Numberformat.Format = "0";
            }

            // The table and chart are added only when at least one hit row was written.
            if (lastRow > headerRow)
            {
                var tableRange = ws.Cells[headerRow, 1, lastRow, lastColumn];
                tableRange.Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;

                string tableName = "SRA_" + CyraVik.Common.EPPlusExcelUtilities.BRASATECExcelHelper.MakeSafeTableName(safeSheetName);
                var table = ws.Tables.Add(tableRange, tableName);
                table.TableStyle = TableStyles.Medium1;

                // Passes the first and last data rows, excluding the header, along with the
                // iteration count.
                AddProbabilityChart(ws, headerRow + 1, lastRow, iterations);
            }

            // AutoFit runs last so that column widths reflect every value written.
            ws.Cells[ws.Dimension.Address].AutoFitColumns();

            return ws;
        }

        /// <summary>
        /// Writes a labeled date in column B, or N/A when the date is missing, and moves the
        /// caller's row past it through the ref parameter.
        /// </summary>
        private void AddKeyEventDateInfo(ExcelWorksheet ws, ref int rowNum, string dateTitle, DateTime? dt)
        {
            ws.Cells[rowNum, 1].Value = dateTitle;
            if (dt.HasValue)
            {
                ws.Cells[rowNum, 2].Value = dt.Value.Date;
                ws.Cells[rowNum, 2].Style.Numberformat.Format = "yyyy-mm-dd";
            }
            else
            {
                ws.Cells[rowNum, 2].Value = "N/A";
            }
            rowNum++;
        }

        private static void StyleHeader(ExcelRange range)
        {
            range.Style.Font.Bold = true;
            range.Style.Font.Color.SetColor(Color.White);
            range.Style.Fill.PatternType = ExcelFillStyle.Solid;
            range.Style.Fill.BackgroundColor.SetColor(Color.FromArgb(68, 114, 196));
            range.Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            range.Style.VerticalAlignment = ExcelVerticalAlignment.Center;
            range.Style.WrapText = true;
        }

        private static void StyleMetricBlock(ExcelRange range)
        {
            range.Style.Border.BorderAround(ExcelBorderStyle.Thin, Color.LightGray);
            range.Style.Fill.PatternType = ExcelFillStyle.Solid;
            range.Style.Fill.BackgroundColor.SetColor(Color.FromArgb(242, 246, 252));
            range.Style.Font.Size = 11;
            range.Style.VerticalAlignment = ExcelVerticalAlignment.Center;
        }

        /// <summary>
        /// The sole way to build a result; iterationsRun is the denominator for every percentage.
        /// </summary>
        internal static KeyEventSRAResult FromKeyEvent(KeyEventActivity keyEvent, int iterationsRun, bool includesRisksAndOpps)
        {
            return new KeyEventSRAResult(keyEvent, iterationsRun, includesRisksAndOpps);
        }
    }
}
