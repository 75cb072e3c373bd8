/*
 * Builds an Excel workbook of schedule audit results with EPPlus: a Summary sheet and one sheet
 * for each audit that has failed items. The Summary sheet holds a section for the main result
 * list, then one section per additional list, then a totals block. Each section lists every audit
 * with its count, total, threshold and score. The summary helpers share _currentRow as a cursor,
 * and each writes at it and advances it, so they depend on the call order CreateSummarySheet sets.
 * Summary Count cells link to the per-audit sheets, and each of those sheets links back to
 * Summary!A1. Errors raised while the sheets are built or saved come back as false.
 */
using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using Prism.Ioc;
using CyraVik.Common.EPPlusExcelUtilities;

namespace TalteRo.ScheduleHealth.General
{
    public class AuditReportExporter
    {
        #region Properties
        /// <summary>
        /// Row cursor shared by the summary helpers; two reports built at once on one instance
        /// would interleave their rows.
        /// </summary>
        private int _currentRow;

        public PjField[] AdditionalFields { get; set; }
        #endregion

        #region Constructors
        public AuditReportExporter()
        {

        }
        #endregion

        #region Methods

        #region Public Methods
        /// <summary>
        /// Runs the synchronous builder on a thread-pool thread, so errors raised inside its try
        /// block arrive as a false result, not a faulted task.
        /// </summary>
        public Task<bool> CreateAuditReportAsync(AuditReportInfo resultInfo, FileInfo workbookFileInfo, Project prj)
        {
            // Task is fully qualified because the MS Project interop namespace, also imported
            // here, defines its own Task type.
            return System.Threading.Tasks.Task.Run(() => CreateAuditReport(resultInfo, workbookFileInfo, prj));
        }

        public bool CreateAuditReport(AuditReportInfo resultInfo, FileInfo WorkbookFileInfo, Project prj)
        {
            bool success = true;

            // Opens the workbook at the given path, or starts an empty one if the file does not
            // exist. Opening happens outside the try, so a failure here propagates instead of
            // returning false.
            using (ExcelPackage package = new ExcelPackage(WorkbookFileInfo))
            {
                try
                {
                    // The summary is built first because its Count hyperlinks name the per-audit
                    // sheets added below, and its used width sizes the header row on each of them.
                    // An existing sheet named Summary makes Add throw, which ends in false.
                    var summaryWs = package.Workbook.Worksheets.Add("Summary");

                    CreateSummarySheet(summaryWs, resultInfo);

                    package.Workbook.Worksheets.MoveToStart("Summary");

                    // Resolved from the Prism container inside the try, so a missing registration
                    // also ends in false.
                    var excelHelper = Prism.Ioc.IContainerProviderExtensions.Resolve<ISSIExcelHelper>(Prism.Ioc.ContainerLocator.Container);

                    // Gathers the main list's results, then each additional list's, in the same
                    // order as the summary sections.
                    var failedAuditArray = new List<IAdvancedScheduleAuditResult>();

                    failedAuditArray.AddRange(resultInfo.MainAuditResultList.AuditResults);

                    foreach (var auditResultList in resultInfo.AdditionalAuditResultLists)
                        failedAuditArray.AddRange(auditResultList.AuditResults);

                    foreach (var auditResult in failedAuditArray)
                    {
                        // Only audits with failed items get a sheet, and the summary's Count
                        // hyperlinks point to these sheets.
                        if (auditResult.FailedItems.Any())
                        {
                            var ws = excelHelper.AddExcelSheetFromList(auditResult.FailedItems, package.Workbook, auditResult.Audit.Name);
                            // Turns A1 into a link back to Summary!A1 and keeps the text the
                            // helper wrote there as the link's display text.
                            ws.Cells[1, 1].Style.Font.UnderLine = true;
                            ws.Cells[1, 1].Style.Font.Color.SetColor(System.Drawing.Color.Blue);
                            ws.Cells[1, 1].Hyperlink = new ExcelHyperLink($"'Summary'!A1", ws.Cells[1, 1].Text);

                            // Deletes the sheet's first table by index; passing false keeps the
                            // cell contents, so only the table object is removed.
                            ws.Tables.Delete(0, false);

                            // Spans row 1 out to the summary's last used column. The summary
                            // writes columns 1 to 5, so this range is A1:E1 whatever this sheet's
                            // own width.
                            var rng = ws.Cells[1, 1, 1, summaryWs.Dimension.End.Column];
                            rng.Style.Font.Bold = true;

                            rng.AutoFitColumns();
                        }
                    }

                    package.Save();
                }
                catch (Exception)
                {
                    // Save is the last step, so the package is not saved when an earlier step
                    // throws.
                    success = false;
                }
            }

            return success;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Lays out the summary from top to bottom by moving _currentRow. For a main list of three
        /// audits, the title goes on row 1, the labels on row 2 and the audits on rows 3 to 5,
        /// which leaves the cursor at 6 and makes the formatted section rows 1 to 5. Each
        /// additional list starts after one blank row (title at 7, labels at 8), and the totals
        /// come after the last section.
        /// </summary>
        private void CreateSummarySheet(ExcelWorksheet ws, AuditReportInfo resultInfo)
        {
            // Reset so each call starts at the top of the sheet.
            _currentRow = 1;

            var sectionStart = _currentRow;

            // The main section uses title font 20 and a 40-point title row, and additional
            // sections use 14 and 30.
            CreateSectionHeaders(ws, resultInfo.MainAuditResultList.Name, 20);

            // CreateSectionHeaders leaves the cursor on the label row; this moves it to the first
            // result row.
            _currentRow++;

            // A fresh AuditResultList leaves AuditResults null, and enumerating null throws, which
            // CreateAuditReport turns into false.
            PopulateAuditResults(ws, resultInfo.MainAuditResultList.AuditResults);

            // _currentRow - 1 is the last result row, so with no results the range covers only the
            // title and label rows. Dimension.Columns is 5 once the labels exist.
            FormatAuditSection(ws, ws.Cells[sectionStart, 1, _currentRow - 1, ws.Dimension.Columns], 40);

            foreach (var auditResultList in resultInfo.AdditionalAuditResultLists)
            {
                // Leaves one blank row between sections.
                _currentRow++;

                sectionStart = _currentRow;

                CreateSectionHeaders(ws, auditResultList.Name, 14);

                _currentRow++;

                PopulateAuditResults(ws, auditResultList.AuditResults);

                FormatAuditSection(ws, ws.Cells[sectionStart, 1, _currentRow - 1, ws.Dimension.Columns], 30);
            }

            CreateTotalsSection(ws, resultInfo);

            // Runs last so the centring reaches every column used by all sections and the totals.
            FormatSummarySheet(ws);
        }

        private static void FormatSummarySheet(ExcelWorksheet ws)
        {
            ws.View.ShowGridLines = false;

            // Centres every used column, then fixes the widths: column A is wider for the wrapped
            // audit names, and B to E share one width.
            for(int col = 1; col <= ws.Dimension.Columns; ++col)
            {
                ws.Columns[col].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
                ws.Columns[col].Style.VerticalAlignment = ExcelVerticalAlignment.Center;
            }

            ws.Column(1).Width = 30;
            ws.Column(2).Width = 15;
            ws.Column(3).Width = 15;
            ws.Column(4).Width = 15;
            ws.Column(5).Width = 15;
        }

        private void FormatAuditSection(ExcelWorksheet ws, ExcelRange sectionRng, int sectionHeaderHeight)
        {
            ws.Rows[sectionRng.Start.Row].Height = sectionHeaderHeight;

            //format section header
            var sectionHeaderRng = ws.Cells[sectionRng.Start.Row, 1, sectionRng.Start.Row, 5];
            // Merges the title across columns A to E, a fixed span rather than the sheet's used
            // width.
            sectionHeaderRng.Merge = true;
            sectionHeaderRng.Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            sectionHeaderRng.Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            // The label row under the title is 10 points shorter than the title row: 40 gives 30,
            // and 30 gives 20.
            ws.Rows[sectionRng.Start.Row + 1].Height = sectionHeaderHeight - 10;

            var fullBorderRng = ws.Cells[sectionRng.Start.Row, 1, sectionRng.End.Row, ws.Dimension.Columns];

            // Sets thin borders on every cell of the section; the medium outline that follows
            // replaces them along the edge of the block.
            fullBorderRng.Style.Border.Top.Style = ExcelBorderStyle.Thin;
            fullBorderRng.Style.Border.Top.Color.SetColor(Color.Black);
            fullBorderRng.Style.Border.Left.Style = ExcelBorderStyle.Thin;
            fullBorderRng.Style.Border.Left.Color.SetColor(Color.Black);
            fullBorderRng.Style.Border.Right.Style = ExcelBorderStyle.Thin;
            fullBorderRng.Style.Border.Right.Color.SetColor(Color.Black);
            fullBorderRng.Style.Border.Bottom.Style = ExcelBorderStyle.Thin;
            fullBorderRng.Style.Border.Bottom.Color.SetColor(Color.Black);

            fullBorderRng.Style.Border.BorderAround(ExcelBorderStyle.Medium, Color.Black, true);

            // The title cell gets its own medium outline plus a solid fill with white text.
            ws.Cells[sectionRng.Start.Row, 1].Style.Border.BorderAround(ExcelBorderStyle.Medium, Color.Black, true);

            ws.Cells[sectionRng.Start.Row, 1].Style.Fill.PatternType = ExcelFillStyle.Solid;
            ws.Cells[sectionRng.Start.Row, 1].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#243b7b"));
            ws.Cells[sectionRng.Start.Row, 1].Style.Font.Color.SetColor(Color.White);

            // The label row directly under the title is outlined and given its own solid fill.
            var colHeaderRng = ws.Cells[sectionRng.Start.Row + 1, 1, sectionRng.Start.Row + 1, ws.Dimension.Columns];

            colHeaderRng.Style.Border.BorderAround(ExcelBorderStyle.Medium, Color.Black, true);
            colHeaderRng.Style.Fill.PatternType = ExcelFillStyle.Solid;
            colHeaderRng.Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#F2F2F2"));
        }

        /// <summary>
        /// Writes one row per result and advances the cursor after each one, so the cursor ends one
        /// row past the last result, which is why callers use _currentRow - 1.
        /// </summary>
        private void PopulateAuditResults(ExcelWorksheet ws, IEnumerable<IAdvancedScheduleAuditResult> auditResults)
        {
            foreach(var auditResult in auditResults)
            {
                PopulateAuditResultDetails(ws, auditResult);

                _currentRow++;
            }
        }

        /// <summary>
        /// Fills the current row: A holds the audit name (wrapped), B the Numerator under Count, C
        /// the Denominator under Total, D the threshold text and E the score with a pass or fail
        /// fill.
        /// </summary>
        private void PopulateAuditResultDetails(ExcelWorksheet ws, IAdvancedScheduleAuditResult auditResult)
        {
            ws.Cells[_currentRow, 1].Value = auditResult.Audit.Name;
            ws.Cells[_currentRow, 1].Style.WrapText = true;
            ws.Cells[_currentRow, 2].Value = auditResult.Numerator;

            // The link targets A1 of a sheet named after the audit, which CreateAuditReport adds
            // only when FailedItems is non-empty, so it resolves when HasFailedItems agrees with
            // that. The name is quoted so that names with spaces still resolve.
            if (auditResult.HasFailedItems)
            {
                ws.Cells[_currentRow, 2].Style.Font.UnderLine = true;
                ws.Cells[_currentRow, 2].Style.Font.Color.SetColor(System.Drawing.Color.Blue);
                ws.Cells[_currentRow, 2].Hyperlink = new ExcelHyperLink($"'{auditResult.Audit.Name}'!A1", ws.Cells[4, _currentRow].Text);
                // Value is set again after the hyperlink so the cell keeps the numerator as its
                // content.
                ws.Cells[_currentRow, 2].Value = auditResult.Numerator;
            }

            ws.Cells[_currentRow, 3].Value = auditResult.Denominator;
            // Threshold is stored as a fraction: 0.25 is written as the condition's symbol
            // followed by 25%.
            ws.Cells[_currentRow, 4].Value = $"{ScheduleHealthEnums.ConvertConditionToSymbol(auditResult.Audit.Target.Condition)} {auditResult.Audit.Target.Threshold * 100}%";
            // Score is stored multiplied by 100, the format's % multiplies by 100 again, and the
            // escaped dot is a literal, so a score of 0.85 is stored as 85 and shown as 85.00%.
            ws.Cells[_currentRow, 5].Style.Numberformat.Format = "#0\\.00%";
            ws.Cells[_currentRow, 5].Value = auditResult.Score * 100;
            ws.Cells[_currentRow, 5].Style.Fill.PatternType = ExcelFillStyle.Solid;

            // The fill depends on Passed alone; Score and Threshold are not compared here.
            if (auditResult.Passed)
                ws.Cells[_currentRow, 5].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#63be7b"));
            else
                ws.Cells[_currentRow, 5].Style.Fill.BackgroundColor.SetColor(System.Drawing.ColorTranslator.FromHtml("#f8696b"));
        }

        /// <summary>
        /// Writes the section title on the current row and the five bold column labels on the next
        /// row, and leaves the cursor on the label row.
        /// </summary>
        private void CreateSectionHeaders(ExcelWorksheet ws, string sectionTitle, int titleFontSize)
        {
            ws.Cells[_currentRow, 1].Value = sectionTitle;
            ws.Cells[_currentRow, 1].Style.Font.Bold = true;
            ws.Cells[_currentRow, 1].Style.Font.Size = titleFontSize;

            _currentRow++;

            ws.Cells[_currentRow, 1].Value = "Audit Name:";
            ws.Cells[_currentRow, 1].Style.Font.Bold = true;
            ws.Cells[_currentRow, 2].Value = "Count:";
            ws.Cells[_currentRow, 2].Style.Font.Bold = true;
            ws.Cells[_currentRow, 3].Value = "Total:";
            ws.Cells[_currentRow, 3].Style.Font.Bold = true;
            ws.Cells[_currentRow, 4].Value = "Threshold:";
            ws.Cells[_currentRow, 4].Style.Font.Bold = true;
            ws.Cells[_currentRow, 5].Value = "Score:";
            ws.Cells[_currentRow, 5].Style.Font.Bold = true;
        }

        /// <summary>
        /// Writes the totals block: a merged Totals header, then four rows, each with a label
        /// merged over A:B and a count merged from C to the last used column.
        /// </summary>
        private void CreateTotalsSection(ExcelWorksheet ws, AuditReportInfo resultInfo)
        {
            // The cursor already sits one row past the last result, so this leaves one blank row
            // before the block.
            _currentRow++;

            var sectionStart = _currentRow;

            ws.Cells[_currentRow, 1].Value = "Totals";

            // Merged across every used column, which is 5 here.
            var sectionHeader = ws.Cells[_currentRow, 1, _currentRow, ws.Dimension.Columns];

            sectionHeader.Merge = true;
            sectionHeader.Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            sectionHeader.Style.VerticalAlignment = ExcelVerticalAlignment.Center;
            sectionHeader.Style.Border.BorderAround(ExcelBorderStyle.Medium, Color.Black, true);

            _currentRow++;
            ws.Cells[_currentRow, 1].Value = "Total Tasks Inspected";
            ws.Cells[_currentRow, 3].Value = resultInfo.TotalItemsInspected;

            ws.Cells[_currentRow, 1, _currentRow, 2].Merge = true;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Merge = true;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            _currentRow++;
            ws.Cells[_currentRow, 1].Value = "Complete Tasks Inspected";
            ws.Cells[_currentRow, 3].Value = resultInfo.CompleteItemsInspected;

            ws.Cells[_currentRow, 1, _currentRow, 2].Merge = true;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Merge = true;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            _currentRow++;
            ws.Cells[_currentRow, 1].Value = "Incomplete Tasks Inspected";
            ws.Cells[_currentRow, 3].Value = resultInfo.IncompleteItemsInspected;

            ws.Cells[_currentRow, 1, _currentRow, 2].Merge = true;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Merge = true;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            _currentRow++;
            ws.Cells[_currentRow, 1].Value = "Baselined Tasks Inspected";
            ws.Cells[_currentRow, 3].Value = resultInfo.BaselinedItemsInspected;

            ws.Cells[_currentRow, 1, _currentRow, 2].Merge = true;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 1, _currentRow, 2].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Merge = true;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
            ws.Cells[_currentRow, 3, _currentRow, ws.Dimension.Columns].Style.VerticalAlignment = ExcelVerticalAlignment.Center;

            // Unlike the audit sections, the cursor now sits on the last written row, so the
            // border range ends at _currentRow rather than _currentRow - 1.
            var borderRng = ws.Cells[sectionStart, 1, _currentRow, ws.Dimension.Columns];

            borderRng.Style.Border.Top.Style = ExcelBorderStyle.Thin;
            borderRng.Style.Border.Top.Color.SetColor(Color.Black);
            borderRng.Style.Border.Left.Style = ExcelBorderStyle.Thin;
            borderRng.Style.Border.Left.Color.SetColor(Color.Black);
            borderRng.Style.Border.Right.Style = ExcelBorderStyle.Thin;
            borderRng.Style.Border.Right.Color.SetColor(Color.Black);
            borderRng.Style.Border.Bottom.Style = ExcelBorderStyle.Thin;
            borderRng.Style.Border.Bottom.Color.SetColor(Color.Black);

            borderRng.Style.Border.BorderAround(ExcelBorderStyle.Medium, Color.Black, true);
        }
        #endregion

        #endregion
    }
}
