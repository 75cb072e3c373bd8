/*
 * Writes a DCMA 14 point assessment summary onto an EPPlus worksheet in one of two layouts:
 * horizontal, with one audit per column, or vertical, with one audit per row. ExportSummary picks
 * a layout strategy and runs it through a fixed sequence: headers, the audit results, the critical
 * path test, the critical path length index, sheet formatting, and then replacing zero-total
 * scores with "NOT RAN". Both strategies share the cell-writing code in LayoutStrategyBase and
 * differ only in where each value lands. After the strategy finishes, two static helpers add a
 * totals block and an optional additional-audits block at fixed positions that the strategy
 * reports.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using OfficeOpenXml;
using TalteRo.ScheduleHealth;

namespace TalteRo.ScheduleHealth.DCMA.FourteenPoint
{
    /// <summary>
    /// Stateless entry point. Each call builds a fresh strategy bound to the given worksheet, so
    /// nothing carries over between exports.
    /// </summary>
    public static class FourteenPointSummaryExporter
    {
        /// <summary>
        /// Exports the DCMA 14 Point Assessment to a summary worksheet.
        /// </summary>
        /// <param name="layout">The layout used for the summary.</param>
        /// <param name="ws">The worksheet the summary is written to.</param>
        /// <param name="auditResults">The collection of advanced schedule audit results.</param>
        /// <param name="additionalAuditResults">The results of the additional audits.</param>
        /// <param name="criticalPathTest">The critical path test result.</param>
        /// <param name="criticalPathLengthIndex">The critical path length index audit.</param>
        /// <param name="totalTasksInspected">The total number of tasks inspected.</param>
        /// <param name="completedTasksInspected">The number of completed tasks inspected.</param>
        /// <param name="incompleteTasksInspected">The number of incomplete tasks inspected.</param>
        /// <param name="baselinedTasksInspected">The number of baselined tasks inspected.</param>
        /// <returns>True when the export completes.</returns>
        public static bool ExportSummary(ExportLayout layout, ExcelWorksheet ws, List<IAdvancedScheduleAuditResult> auditResults, IEnumerable<IAdvancedScheduleAuditResult> additionalAuditResults, CriticalPathTestResult criticalPathTest, CriticalPathLengthIndexAudit criticalPathLengthIndex, int totalTasksInspected, int completedTasksInspected, int incompleteTasksInspected, int baselinedTasksInspected)
        {
            ILayoutStrategy layoutStrategy;
            // Any layout value other than Horizontal, including an undefined enum value, falls
            // through to the vertical layout.
            switch (layout)
            {
                case ExportLayout.Horizontal:
                    layoutStrategy = new HorizontalLayoutStrategy(ws);
                    break;
                case ExportLayout.Vertical:
                default:
                    layoutStrategy = new VerticalLayoutStrategy(ws);
                    break;
            }

            // The order of these calls matters. The vertical layout finds the critical path length
            // index row by scanning for the first empty name cell, so the audit results and the
            // critical path test must already be written. Formatting reads Worksheet.Dimension, so
            // it must follow all data writes. RemoveUnranAudits runs last among the strategy calls
            // and overwrites score cells after formatting.
            layoutStrategy.CreateGeneralHeaders();
            layoutStrategy.PopulateDCMAAuditResults(auditResults);
            layoutStrategy.PopulateCriticalPathTestResults(criticalPathTest);
            layoutStrategy.PopulateCriticalLengthIndexResults(criticalPathLengthIndex);
            layoutStrategy.FormatSummarySheet();
            layoutStrategy.RemoveUnranAudits();
            // The footer blocks are written after formatting, so they sit outside the
            // Dimension-based borders and alignment and carry their own styling.
            var footerPositions = layoutStrategy.GetFooterPositions();
            AddTotals(ws, footerPositions.totalsStartRow, footerPositions.totalsStartCol, totalTasksInspected, completedTasksInspected, incompleteTasksInspected, baselinedTasksInspected);
            AddAdditionalAuditsSummary(ws, footerPositions.addlAuddtsStartRow, footerPositions.addlAuditsStartCol, additionalAuditResults);

            // Returns true on every path that completes; a failure surfaces only as an exception.
            return true;
        }

        /// <summary>
        /// Writes a five-row block: a "Totals" title merged across two columns at startRow, then
        /// four label/count rows beneath it. With startRow 8, the title is on row 8 and the counts
        /// fill rows 9 to 12.
        /// </summary>
        private static void AddTotals(ExcelWorksheet ws, int startRow, int startCol, int totalTasksInspected, int completedTasksInspected, int incompleteTasksInspected, int baselinedTasksInspected)
        {
            int currentRow = startRow;

            ws.Cells[currentRow, startCol].Value = "Totals";
            currentRow++;
            ws.Cells[currentRow, startCol].Value = "Total Tasks";
            ws.Cells[currentRow, startCol + 1].Value = totalTasksInspected;
            currentRow++;
            ws.Cells[currentRow, startCol].Value = "Complete Tasks";
            ws.Cells[currentRow, startCol + 1].Value = completedTasksInspected;
            currentRow++;
            ws.Cells[currentRow, startCol].Value = "Incomplete Tasks";
            ws.Cells[currentRow, startCol + 1].Value = incompleteTasksInspected;
            currentRow++;
            ws.Cells[currentRow, startCol].Value = "Baselined Tasks";
            ws.Cells[currentRow, startCol + 1].Value = baselinedTasksInspected;
            // At this point currentRow is startRow + 4, the last count row, and it bounds every
            // range below.
            var mergedCells = ws.Cells[startRow, startCol, startRow, startCol + 1];
            mergedCells.Merge = true;
            mergedCells.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
            mergedCells.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            // Labels are left-aligned and counts centered, each over the rows below the title.
            var auditNameCol = ws.Cells[startRow + 1, startCol, currentRow, startCol];
            auditNameCol.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Left;
            auditNameCol.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            var countCol = ws.Cells[startRow + 1, startCol + 1, currentRow, startCol + 1];
            countCol.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
            countCol.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            // Each cell in the label/count grid gets medium borders, then the whole grid gets a
            // thick outline.
            var totalsRange = ws.Cells[startRow + 1, startCol, currentRow, startCol + 1];
            totalsRange.Style.Border.Top.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Top.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Left.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Right.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Bottom.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
            // The title gets its own thick outline, separate from the grid under it.
            var totalsTitle = ws.Cells[startRow, startCol, startRow, startCol + 1];
            totalsTitle.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
        }

        /// <summary>
        /// Lists each additional audit with its failed-item count under an "Additional Audits"
        /// title, using the same two-column styling as the totals block.
        /// </summary>
        private static void AddAdditionalAuditsSummary(ExcelWorksheet ws, int startRow, int startCol, IEnumerable<IAdvancedScheduleAuditResult> additionalAuditResults)
        {
            // An empty sequence writes nothing at all, not even the title. Count() enumerates the
            // sequence once here, and the foreach enumerates it again.
            if (additionalAuditResults.Count() == 0)
            {
                return;
            }
            int currentRow = startRow;
            ws.Cells[startRow, startCol].Value = "Additional Audits";

            foreach (var auditResult in additionalAuditResults)
            {
                // Incrementing before writing keeps startRow for the title. The first audit lands
                // on startRow + 1, and currentRow ends on the last audit row.
                currentRow++;

                ws.Cells[currentRow, startCol].Value = auditResult.Audit.Name;

                var countCell = ws.Cells[currentRow, startCol + 1];

                // Only audits with failed items get a link. It is styled as blue underlined text
                // and points at cell A1 of a sheet named after the audit; the sheet name is quoted
                // so names containing spaces still resolve.
                if (auditResult.FailedItems.Count > 0)
                {
                    countCell.Style.Font.UnderLine = true;
                    countCell.Style.Font.Color.SetColor(System.Drawing.Color.Blue);
                    countCell.Hyperlink = new ExcelHyperLink($"'{auditResult.Audit.Name}'!A1", countCell.Text);
                }

                // The count is written for every audit, including a count of zero.
                countCell.Value = auditResult.FailedItems.Count;
            }

            // Formatting for the audit totals
            var mergedCells = ws.Cells[startRow, startCol, startRow, startCol + 1];
            mergedCells.Merge = true;
            mergedCells.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
            mergedCells.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            // These ranges span from the first audit row down to currentRow, the last row written
            // in the loop.
            var auditNameCol = ws.Cells[startRow + 1, startCol, currentRow, startCol];
            auditNameCol.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Left;
            auditNameCol.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            var countCol = ws.Cells[startRow + 1, startCol + 1, currentRow, startCol + 1];
            countCol.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
            countCol.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
            var totalsRange = ws.Cells[startRow + 1, startCol, currentRow, startCol + 1];
            totalsRange.Style.Border.Top.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Top.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Left.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Right.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
            totalsRange.Style.Border.Bottom.Color.SetColor(System.Drawing.Color.Black);
            totalsRange.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
            var totalsTitle = ws.Cells[startRow, startCol, startRow, startCol + 1];
            totalsTitle.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
        }

        /// <summary>
        /// The contract that ExportSummary drives in a fixed order. Each implementation decides
        /// where values land on the sheet.
        /// </summary>
        private interface ILayoutStrategy
        {
            void CreateGeneralHeaders();
            void PopulateDCMAAuditResults(IEnumerable<IAdvancedScheduleAuditResult> auditResults);
            void PopulateCriticalPathTestResults(CriticalPathTestResult criticalPathTest);
            void PopulateCriticalLengthIndexResults(CriticalPathLengthIndexAudit criticalPathLengthIndex);
            void FormatSummarySheet();
            void RemoveUnranAudits();
            (int totalsStartRow, int totalsStartCol, int addlAuddtsStartRow, int addlAuditsStartCol) GetFooterPositions();
        }

        /// <summary>
        /// Holds the target worksheet and the shared code that writes one audit result. Subclasses
        /// supply the cell coordinates through GetAuditResultCellPositions.
        /// </summary>
        private abstract class LayoutStrategyBase : ILayoutStrategy
        {
            protected ExcelWorksheet Worksheet { get; set; }

            protected LayoutStrategyBase(ExcelWorksheet ws)
            {
                Worksheet = ws;
            }

            public abstract void CreateGeneralHeaders();

            public abstract void PopulateDCMAAuditResults(IEnumerable<IAdvancedScheduleAuditResult> auditResults);

            public abstract void PopulateCriticalPathTestResults(CriticalPathTestResult criticalPathTest);

            public abstract void PopulateCriticalLengthIndexResults(CriticalPathLengthIndexAudit criticalPathLengthIndex);

            public abstract void FormatSummarySheet();

            public abstract void RemoveUnranAudits();

            public abstract (int totalsStartRow, int totalsStartCol, int addlAuddtsStartRow, int addlAuditsStartCol) GetFooterPositions();

            /// <summary>
            /// Maps a position index to the five cells of one audit. The horizontal layout treats
            /// the index as a column, and the vertical layout treats it as a row.
            /// </summary>
            protected abstract (int auditNameRow, int auditNameCol, int scoreRow, int scoreCol, int numeratorRow, int numeratorCol, int denominatorRow, int denominatorCol, int thresholdRow, int thresholdCol) GetAuditResultCellPositions(int index);

            /// <summary>
            /// Writes the name, score, count, total and threshold for one audit into the cells that
            /// the subclass gives for positionIndex.
            /// </summary>
            protected void PopulateDCMAAuditResultDetails(int positionIndex,
                IAdvancedScheduleAuditResult auditResult)
            {
                var (auditNameRow,
                     auditNameCol,
                     scoreRow,
                     scoreCol,
                     numeratorRow,
                     numeratorCol,
                     denominatorRow,
                     denominatorCol,
                     thresholdRow,
                     thresholdCol) = GetAuditResultCellPositions(positionIndex);

                Worksheet.Cells[auditNameRow, auditNameCol].Value = auditResult.Audit.Name;
                Worksheet.Cells[auditNameRow, auditNameCol].Style.Font.Bold = true;
                Worksheet.Cells[auditNameRow, auditNameCol].Style.WrapText = true;
                // The score is stored multiplied by 100, so a score of 0.25 is written as the
                // number 25.
                Worksheet.Cells[scoreRow, scoreCol].Value = auditResult.Score * 100;
                Worksheet.Cells[scoreRow, scoreCol].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;

                // The fill color follows auditResult.Passed, not the score value.
                // RemoveUnranAudits may later replace both the value and the fill with "NOT RAN".
                if (auditResult.Passed)
                {
                    Worksheet.Cells[scoreRow, scoreCol].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#63be7b"));
                }
                else
                {
                    Worksheet.Cells[scoreRow, scoreCol].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#f8696b"));
                }

                Worksheet.Cells[scoreRow, scoreCol].Style.Numberformat.Format = "#0\\.00%";

                // When the audit has failed items, the count cell links to cell A1 of a sheet
                // named after the audit, with the name quoted so spaces are allowed.
                if (auditResult.HasFailedItems)
                {
                    Worksheet.Cells[numeratorRow, numeratorCol].Style.Font.UnderLine = true;
                    Worksheet.Cells[numeratorRow, numeratorCol].Style.Font.Color.SetColor(System.Drawing.Color.Blue);
                    Worksheet.Cells[numeratorRow, numeratorCol].Hyperlink = new ExcelHyperLink($"'{auditResult.Audit.Name}'!A1", Worksheet.Cells[numeratorRow, numeratorCol].Text);
                    Worksheet.Cells[numeratorRow, numeratorCol].Value = auditResult.Numerator;
                }
                else
                {
                    // Without failed items, the count for the audit named exactly "Critical Path
                    // Length Index" is divided by 480d before it is written. Every other audit
                    // writes its raw numerator.
                    if (auditResult.Audit.Name != "Critical Path Length Index")
                    {
                        Worksheet.Cells[numeratorRow, numeratorCol].Value = auditResult.Numerator;
                    }
                    else
                    {
                        Worksheet.Cells[numeratorRow, numeratorCol].Value = auditResult.Numerator / 480d;
                    }
                }

                // The total is scaled the same way for that audit name. A denominator of 4800
                // becomes 10; any other audit writes its raw denominator.
                if (auditResult.Audit.Name != "Critical Path Length Index")
                {
                    Worksheet.Cells[denominatorRow, denominatorCol].Value = auditResult.Denominator;
                }
                else
                {
                    Worksheet.Cells[denominatorRow, denominatorCol].Value = auditResult.Denominator / 480d;
                }

                // The threshold cell shows the condition symbol, a space, the threshold multiplied
                // by 100, and a percent sign.
                Worksheet.Cells[thresholdRow, thresholdCol].Value = $"{ScheduleHealthEnums.ConvertConditionToSymbol(auditResult.Audit.Target.Condition)} {auditResult.Audit.Target.Threshold * 100}%";
            }
        }

        /// <summary>
        /// Lays audits out left to right. Row 2 holds the audit names, rows 3 to 6 hold score,
        /// count, total and threshold, and column 1 holds the row labels.
        /// </summary>
        private class HorizontalLayoutStrategy : LayoutStrategyBase
        {
            public HorizontalLayoutStrategy(ExcelWorksheet ws) : base(ws)
            {
            }

            /// <summary>
            /// The labels in column 1 line up with the fixed rows used by
            /// GetAuditResultCellPositions: "Count" is the numerator row and "Total" is the
            /// denominator row.
            /// </summary>
            public override void CreateGeneralHeaders()
            {
                Worksheet.Cells[1, 1].Value = "DCMA 14 Point Assessment Results Run by BRASATEC Tools";
                Worksheet.Cells[1, 1].Style.Font.Bold = true;
                Worksheet.Cells[1, 1].Style.Font.Size = 20;
                Worksheet.Cells[3, 1].Value = "Score:";
                Worksheet.Cells[3, 1].Style.Font.Bold = true;
                Worksheet.Cells[4, 1].Value = "Count:";
                Worksheet.Cells[4, 1].Style.Font.Bold = true;
                Worksheet.Cells[5, 1].Value = "Total:";
                Worksheet.Cells[5, 1].Style.Font.Bold = true;
                Worksheet.Cells[6, 1].Value = "Threshold:";
                Worksheet.Cells[6, 1].Style.Font.Bold = true;
            }

            public override void PopulateDCMAAuditResults(IEnumerable<IAdvancedScheduleAuditResult> auditResults)
            {
                // Audit columns start at 2, just right of the label column.
                int auditIndex = 2;

                foreach (var kvp in auditResults)
                {
                    PopulateDCMAAuditResultDetails(auditIndex, kvp);

                    // After column 14 the index jumps to 17, keeping columns 15 and 16 for the
                    // critical path test and the critical path length index. The first result
                    // lands in column 2, the thirteenth in column 14, and the fourteenth in column
                    // 17.
                    auditIndex = auditIndex == 14 ? 17 : auditIndex + 1;
                }
            }

            public override void PopulateCriticalPathTestResults(CriticalPathTestResult criticalPathTest)
            {
                // Column 15 is one of the two slots skipped by PopulateDCMAAuditResults.
                int colIndex = 15;
                Worksheet.Cells[2, colIndex].Value = "Critical Path Test";
                Worksheet.Cells[2, colIndex].Style.Font.Bold = true;
                Worksheet.Cells[2, colIndex].Style.WrapText = true;
                // The solid fill pattern is set first, so each branch only has to choose a color.
                Worksheet.Cells[3, colIndex].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;

                // A null result is shown as "NOT RAN" rather than treated as a failure.
                if (criticalPathTest != null)
                {
                    if (criticalPathTest.Passed)
                    {
                        Worksheet.Cells[3, colIndex].Value = "Pass";
                        Worksheet.Cells[3, colIndex].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#63be7b"));
                    }
                    else
                    {
                        Worksheet.Cells[3, colIndex].Value = "Fail";
                        Worksheet.Cells[3, colIndex].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#f8696b"));
                    }
                }
                else
                {
                    Worksheet.Cells[3, colIndex].Value = "NOT RAN";
                    Worksheet.Cells[3, colIndex].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#fff"));
                }

                // This test has no count or total. Writing "NA" in the total row also keeps
                // RemoveUnranAudits from matching this column, because it acts only on a total
                // that reads "0".
                Worksheet.Cells[4, colIndex].Value = "NA";
                Worksheet.Cells[5, colIndex].Value = "NA";
                Worksheet.Cells[6, colIndex].Value = "Pass/Fail";
            }

            public override void PopulateCriticalLengthIndexResults(CriticalPathLengthIndexAudit criticalPathLengthIndex)
            {
                // Column 16 is the other slot skipped during the audit loop.
                // criticalPathLengthIndex is dereferenced directly, so a null argument throws
                // here.
                PopulateDCMAAuditResultDetails(16, criticalPathLengthIndex.Result);
            }

            /// <summary>
            /// Must run after all data is written, because the column loop and the border ranges
            /// are sized from Worksheet.Dimension.
            /// </summary>
            public override void FormatSummarySheet()
            {
                // Remove gridlines
                Worksheet.View.ShowGridLines = false;

                // Formatting
                Worksheet.Rows[1].Height = 50;
                // Center-align the header cells
                var range = Worksheet.Cells[1, 1, 1, 17];
                // The title cell is merged across columns 1 to 17, the widest the audit grid can
                // reach when it holds fourteen results.
                range.Merge = true;
                range.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                range.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;

                // Row 2 is made tall to fit the wrapped audit names.
                Worksheet.Rows[2].Height = 50;

                // Every used column gets width 14 and centered text.
                for (int col = 1; col <= Worksheet.Dimension.Columns; col++)
                {
                    Worksheet.Columns[col].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                    Worksheet.Columns[col].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                    Worksheet.Columns[col].Width = 14;
                }

                // The four value rows, 3 to 6, get a height of 25.
                for (int row = 3; row <= 6; row++)
                {
                    Worksheet.Rows[row].Height = 25;
                }


                // The borders cover the used range as it stands now, which excludes the footer
                // blocks written later.
                ApplyBorders(Worksheet.Cells[1, 1, Worksheet.Dimension.Rows, Worksheet.Dimension.Columns]);
                Worksheet.Cells[1, 1].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[1, 1].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                Worksheet.Cells[1, 1].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#243b7b"));
                Worksheet.Cells[1, 1].Style.Font.Color.SetColor(System.Drawing.Color.White);
                // The audit name row, from column 2 to the last used column, gets a thick outline
                // and the header fill.
                Worksheet.Cells[2, 2, 2, Worksheet.Dimension.Columns].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[2, 2, 2, Worksheet.Dimension.Columns].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                Worksheet.Cells[2, 2, 2, Worksheet.Dimension.Columns].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#F2F2F2"));
                // Column 1, which holds the row labels, gets the same outline and fill from row 2
                // down.
                Worksheet.Cells[2, 1, Worksheet.Dimension.Rows, 1].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[2, 1, Worksheet.Dimension.Rows, 1].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                Worksheet.Cells[2, 1, Worksheet.Dimension.Rows, 1].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#F2F2F2"));
            }

            /// <summary>
            /// Gives every cell in the range medium borders on all four edges, then puts a thick
            /// outline around the whole range.
            /// </summary>
            static void ApplyBorders(ExcelRange rng)
            {
                rng.Style.Border.Top.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Top.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Left.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Right.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Bottom.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
            }

            /// <summary>
            /// Any audit column whose total cell in row 5 displays "0" has its score replaced with
            /// "NOT RAN" on a white fill. The check uses the displayed text, so only a total that
            /// renders exactly as "0" matches. Column 1 is skipped because it holds labels.
            /// </summary>
            public override void RemoveUnranAudits()
            {
                for (int colIndex = 2; colIndex <= Worksheet.Dimension.End.Column; colIndex++)
                {
                    if (Worksheet.Cells[5, colIndex].Text == "0")
                    {
                        Worksheet.Cells[3, colIndex].Value = "NOT RAN";
                        Worksheet.Cells[3, colIndex].Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.White);
                    }
                }
            }

            /// <summary>
            /// Fixed footer positions. Totals fill rows 8 to 12, leaving row 13 blank before the
            /// additional audits start at row 14.
            /// </summary>
            public override (int totalsStartRow, int totalsStartCol, int addlAuddtsStartRow, int addlAuditsStartCol) GetFooterPositions()
            {
                int totlasStartRow = 8;
                int totalsStartCol = 1;
                int addlAuddtsStartRow = 14;
                int addlAuditsStartCol = 1;

                return (totlasStartRow, totalsStartCol, addlAuddtsStartRow, addlAuditsStartCol);
            }

            /// <summary>
            /// The index is the column, and each field sits on its own fixed row.
            /// </summary>
            protected override (int auditNameRow, int auditNameCol, int scoreRow, int scoreCol, int numeratorRow, int numeratorCol, int denominatorRow, int denominatorCol, int thresholdRow, int thresholdCol) GetAuditResultCellPositions(int index)
            {
                return
                    (
                        auditNameRow: 2, auditNameCol: index,
                        scoreRow: 3, scoreCol: index,
                        numeratorRow: 4, numeratorCol: index,
                        denominatorRow: 5, denominatorCol: index,
                        thresholdRow: 6, thresholdCol: index
                    );
            }
        }

        /// <summary>
        /// Lays audits out top to bottom, one row per audit, with headers on row 2 and five fixed
        /// columns.
        /// </summary>
        private class VerticalLayoutStrategy : LayoutStrategyBase
        {
            /// <summary>
            /// The first data row, directly under the header row. The audit loop, the unran-audit
            /// scan and GetNextAvailableRow all begin here.
            /// </summary>
            private const int STARTING_ROW_INDEX = 3;
            private const int AUDIT_NAME_COL = 1;
            private const int SCORE_COL = 2;
            private const int COUNT_COL = 3;
            private const int TOTAL_COL = 4;
            private const int THRESHOLD_COL = 5;

            public VerticalLayoutStrategy(ExcelWorksheet ws) : base(ws)
            {
            }

            public override void CreateGeneralHeaders()
            {
                Worksheet.Cells[1, 1].Value = "DCMA 14 Point Assessment Results Run by BRASATEC Tools";
                Worksheet.Cells[1, 1].Style.Font.Bold = true;
                Worksheet.Cells[1, 1].Style.Font.Size = 20;
                Worksheet.Cells[2, AUDIT_NAME_COL].Value = "Audit Name";
                Worksheet.Cells[2, AUDIT_NAME_COL].Style.Font.Bold = true;
                Worksheet.Cells[2, COUNT_COL].Value = "Count";
                Worksheet.Cells[2, COUNT_COL].Style.Font.Bold = true;
                Worksheet.Cells[2, TOTAL_COL].Value = "Total";
                Worksheet.Cells[2, TOTAL_COL].Style.Font.Bold = true;
                Worksheet.Cells[2, THRESHOLD_COL].Value = "Threshold";
                Worksheet.Cells[2, THRESHOLD_COL].Style.Font.Bold = true;
                Worksheet.Cells[2, SCORE_COL].Value = "Score";
                Worksheet.Cells[2, SCORE_COL].Style.Font.Bold = true;
            }

            public override void PopulateDCMAAuditResults(IEnumerable<IAdvancedScheduleAuditResult> auditResults)
            {
                int row = STARTING_ROW_INDEX;

                foreach (var kvp in auditResults)
                {
                    PopulateDCMAAuditResultDetails(row, kvp);
                    // Rows run from 3 to 15 and then jump to 18, leaving row 16 for the critical
                    // path test. The thirteenth result lands on row 15 and the fourteenth on row
                    // 18.
                    row = row == 15 ? 18 : row + 1;
                }
            }

            public override void PopulateCriticalPathTestResults(CriticalPathTestResult criticalPathTest)
            {
                // Row 16 is the row skipped by PopulateDCMAAuditResults. It is written here even
                // when fewer than thirteen results leave empty rows above it.
                int rowIndex = 16;
                Worksheet.Cells[rowIndex, AUDIT_NAME_COL].Value = "Critical Path Test";
                Worksheet.Cells[rowIndex, AUDIT_NAME_COL].Style.Font.Bold = true;
                Worksheet.Cells[rowIndex, SCORE_COL].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;

                if (criticalPathTest != null)
                {
                    if (criticalPathTest.Passed)
                    {
                        Worksheet.Cells[rowIndex, SCORE_COL].Value = "Pass";
                        Worksheet.Cells[rowIndex, SCORE_COL].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#63be7b"));
                    }
                    else
                    {
                        Worksheet.Cells[rowIndex, SCORE_COL].Value = "Fail";
                        Worksheet.Cells[rowIndex, SCORE_COL].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#f8696b"));
                    }
                }
                else
                {
                    Worksheet.Cells[rowIndex, SCORE_COL].Value = "NOT RAN";
                    Worksheet.Cells[rowIndex, SCORE_COL].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#fff"));
                }

                // As in the horizontal layout, "NA" in the total column keeps RemoveUnranAudits
                // from overwriting this row.
                Worksheet.Cells[rowIndex, COUNT_COL].Value = "NA";
                Worksheet.Cells[rowIndex, TOTAL_COL].Value = "NA";
                Worksheet.Cells[rowIndex, THRESHOLD_COL].Value = "Pass/Fail";
            }

            public override void PopulateCriticalLengthIndexResults(CriticalPathLengthIndexAudit criticalPathLengthIndex)
            {
                // The row is found by scanning, not fixed. With thirteen or more results, rows 3
                // to 16 are filled and the index lands on row 17. With ten results, rows 3 to 12
                // are filled and it lands on row 13.
                var availRow = GetNextAvailableRow();

                PopulateDCMAAuditResultDetails(availRow, criticalPathLengthIndex.Result);
            }

            /// <summary>
            /// Runs after all data writes, because the row range it formats comes from
            /// Worksheet.Dimension.
            /// </summary>
            public override void FormatSummarySheet()
            {
                // Remove gridlines
                Worksheet.View.ShowGridLines = false;

                // Formatting
                Worksheet.Rows[1].Height = 50;

                // Center-align the header cells
                var range = Worksheet.Cells[1, 1, 1, 5];
                // The title is merged across the five data columns.
                range.Merge = true;
                range.Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                range.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;

                // Change height of each row in DCMA audit results
                range = Worksheet.Cells[2, 1, Worksheet.Dimension.Rows, 1];
                // EntireRow gives every used row from row 2 down a height of 25.
                range.EntireRow.Height = 25;

                // Center-align all columns and set width
                for (int i = 1; i <= 5; i++)
                {
                    Worksheet.Columns[i].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                    Worksheet.Columns[i].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                    // Each of the five columns is centered and set to width 20; column 1 is
                    // widened afterwards for the audit names.
                    Worksheet.Columns[i].Width = 20;
                }

                // Set width of column 1 to 50
                Worksheet.Columns[1].Width = 50;

                // Create borders
                var rowCount = Worksheet.Dimension?.Rows ?? 1;
                // rowCount falls back to 1 when Dimension is null. Otherwise the borders run from
                // the title down to the last used row across columns 1 to 5.
                range = Worksheet.Cells[1, 1, rowCount, 5];
                ApplyBorders(range);
                Worksheet.Cells[1, 1].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[1, 1].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                Worksheet.Cells[1, 1].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#243b7b"));
                Worksheet.Cells[1, 1].Style.Font.Color.SetColor(System.Drawing.Color.White);
                // The header row gets a thick outline and the header fill.
                Worksheet.Cells[2, 1, 2, 5].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[2, 1, 2, 5].Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid;
                Worksheet.Cells[2, 1, 2, 5].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#F2F2F2"));
                // Separate thick outlines go around the audit name column below the header and
                // around the "Audit Name" header cell.
                Worksheet.Cells[3, 1, rowCount, 1].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
                Worksheet.Cells[2, 1].Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
            }

            /// <summary>
            /// The same border pass as the horizontal layout's helper, declared here as an instance
            /// method.
            /// </summary>
            void ApplyBorders(ExcelRange rng)
            {
                rng.Style.Border.Top.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Top.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Left.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Left.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Right.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Right.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Medium;
                rng.Style.Border.Bottom.Color.SetColor(System.Drawing.Color.Black);
                rng.Style.Border.BorderAround(OfficeOpenXml.Style.ExcelBorderStyle.Thick, System.Drawing.Color.Black, true);
            }

            /// <summary>
            /// Scans every used row from row 3 down, so the critical path length index row is
            /// checked too. The critical path test row is skipped because its total reads "NA".
            /// </summary>
            public override void RemoveUnranAudits()
            {
                var rowCount = Worksheet.Dimension?.Rows ?? 1;

                for (int rowIndex = STARTING_ROW_INDEX; rowIndex <= rowCount; rowIndex++)
                {
                    if (Worksheet.Cells[rowIndex, TOTAL_COL].Text == "0")
                    {
                        Worksheet.Cells[rowIndex, SCORE_COL].Value = "NOT RAN";
                        Worksheet.Cells[rowIndex, SCORE_COL].Style.Fill.BackgroundColor.SetColor(System.Drawing.Color.White);
                    }
                }
            }

            /// <summary>
            /// Totals fill rows 21 to 25 and the additional audits start at row 27, leaving row 26
            /// blank. These rows are fixed and do not move with the number of audit rows.
            /// </summary>
            public override (int totalsStartRow, int totalsStartCol, int addlAuddtsStartRow, int addlAuditsStartCol) GetFooterPositions()
            {
                int totlasStartRow = 21;
                int totalsStartCol = 1;
                int addlAuddtsStartRow = 27;
                int addlAuditsStartCol = 1;

                return (totlasStartRow, totalsStartCol, addlAuddtsStartRow, addlAuditsStartCol);
            }

            /// <summary>
            /// The index is the row, and each field has its own fixed column.
            /// </summary>
            protected override (int auditNameRow, int auditNameCol, int scoreRow, int scoreCol, int numeratorRow, int numeratorCol, int denominatorRow, int denominatorCol, int thresholdRow, int thresholdCol) GetAuditResultCellPositions(int index)
            {
                return
                     (
                        auditNameRow: index, auditNameCol: AUDIT_NAME_COL,
                        scoreRow: index, scoreCol: SCORE_COL,
                        numeratorRow: index, numeratorCol: COUNT_COL,
                        denominatorRow: index, denominatorCol: TOTAL_COL,
                        thresholdRow: index, thresholdCol: THRESHOLD_COL
                     );
            }

            /// <summary>
            /// Returns the first row at or below row 3 whose audit name cell is empty. A gap left
            /// by fewer audits is taken here, and a row written with a null audit name would also
            /// count as empty.
            /// </summary>
            int GetNextAvailableRow()
            {
                int row = STARTING_ROW_INDEX;

                while (Worksheet.Cells[row, AUDIT_NAME_COL].Value != null)
                {
                    row++;
                }

                return row;
            }
        }
    }
}
