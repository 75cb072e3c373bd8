/*
 * Checks the Excel helper: a list of objects written to a named sheet with headers and order taken
 * from EPPlus attributes, refusal of a second sheet under a name already used, and the cleaning of
 * sheet and table names.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using CyraVik.Common.EPPlusExcelUtilities;
using OfficeOpenXml;
using OfficeOpenXml.Attributes;
using Xunit;

namespace CyraVik.Shared.Tests
{
    public class ExcelHelperTests
    {
        /// <summary>
        /// EpplusTableColumn sets each column's header and order; Note carries EpplusIgnore, so no
        /// fourth column is expected.
        /// </summary>
        public class FailedItem
        {
            [EpplusTableColumn(Header = "Unique ID", Order = 1)]
            public int UniqueID { get; set; }
            [EpplusTableColumn(Header = "Name", Order = 2)]
            public string Name { get; set; }
            [EpplusTableColumn(Header = "Finish", Order = 3)]
            public DateTime Finish { get; set; }
            [EpplusIgnore]
            public string Note { get; set; }
        }

        [Fact]
        public void ListBecomesSheetWithHeaderRowAndDateFormat()
        {
            var items = new List<FailedItem> { new FailedItem { UniqueID = 7, Name = "Design", Finish = new DateTime(2026, 3, 4) }, new FailedItem { UniqueID = 9, Name = "Build", Finish = new DateTime(2026, 5, 6) } };
            var file = new FileInfo(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xlsx"));
            using (var package = new ExcelPackage())
            {
                // The package is saved and then reopened, so the assertions read what was written
                // to the file.
                Assert.NotNull(new BRASATECExcelHelper().AddExcelSheetFromList(items, package.Workbook, "Missing Logic"));
                package.SaveAs(file);
            }
            using (var package = new ExcelPackage(file))
            {
                var ws = package.Workbook.Worksheets["Missing Logic"];
                Assert.Equal(new object[] { "Unique ID", "Name", "Finish" }, new[] { ws.Cells[1, 1].Value, ws.Cells[1, 2].Value, ws.Cells[1, 3].Value });
                // Row 3 holds the second item because row 1 is the header; the number is converted
                // because the cell may hold it as another numeric type.
                Assert.Equal(9d, Convert.ToDouble(ws.Cells[3, 1].Value));
                Assert.Equal("Build", ws.Cells[3, 2].Value);
                Assert.Equal(new DateTime(2026, 5, 6), ws.Cells[3, 3].GetValue<DateTime>());
                // Date cells are expected to carry the current culture's short date pattern as
                // their number format.
                Assert.Equal(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, ws.Cells[3, 3].Style.Numberformat.Format);
                // Two items and three columns leave row 4 and column 4 empty, which confirms the
                // ignored Note was not written.
                Assert.Null(ws.Cells[4, 1].Value);
                Assert.Null(ws.Cells[1, 4].Value);
            }
            file.Delete();
        }

        [Fact]
        public void SecondSheetOfSameNameGivesNull()
        {
            using (var package = new ExcelPackage())
            {
                var helper = new BRASATECExcelHelper();
                var items = new[] { new FailedItem { UniqueID = 1 } };
                Assert.NotNull(helper.CreateExcelSheetFromList(items, package, "Removed Logic"));
                // A second sheet under a name already in the package gives null rather than an
                // exception.
                Assert.Null(helper.CreateExcelSheetFromList(items, package, "Removed Logic"));
            }
        }

        [Fact]
        public void SafeWorksheetNameIsCleanedShortenedAndMadeUnique()
        {
            var existing = new HashSet<string> { "Key_Event_ Milestone A_B", "0123456789012345678901234567890" };
            // Trimming drops the outer spaces and apostrophes, and /, : and ? become underscores,
            // giving Key_Event_ Milestone A_B; that name exists, so " (2)" is appended.
            Assert.Equal("Key_Event_ Milestone A_B (2)", BRASATECExcelHelper.MakeSafeWorksheetName(" 'Key/Event: Milestone A?B' ", existing));
            // The 34 digits exceed Excel's 31-character sheet-name limit; the 31-character cut
            // already exists, so the name is cut to 27 characters to leave room for " (2)", giving
            // 31 in all.
            Assert.Equal("012345678901234567890123456 (2)", BRASATECExcelHelper.MakeSafeWorksheetName("0123456789012345678901234567890123", existing));
            // An Excel table name may not begin with a digit or contain a space, so an underscore
            // is put in front and the space becomes one.
            Assert.Equal("_2026_Finish", BRASATECExcelHelper.MakeSafeTableName("2026 Finish"));
        }
    }
}
