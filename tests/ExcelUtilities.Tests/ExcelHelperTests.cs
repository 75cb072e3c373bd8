using System.IO;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExcelUtilities.Tests
{
    public class ExcelHelperTests
    {
        [Fact]
        public void StartsExcelWhenNoneRunsAndOptimizesThenRestores()
        {
            Assert.False(ExcelHelper.IsExcelOpen());
            var helper = new ExcelHelper();
            Assert.NotNull(helper.ExcelApplication);

            helper.OptimizeExcelStart();
            Assert.False(helper.ExcelApplication.ScreenUpdating);
            Assert.Equal(Excel.XlCalculation.xlCalculationManual, helper.ExcelApplication.Calculation);

            helper.OptimizeExcelEnd();
            Assert.True(helper.ExcelApplication.ScreenUpdating);
            Assert.Equal(Excel.XlCalculation.xlCalculationAutomatic, helper.ExcelApplication.Calculation);
        }

        [Fact]
        public void SetAllBordersDrawsEdgesAndInsideLines()
        {
            var app = ExcelHelper.GetExcelApplicationObject();
            Excel.Workbook book = app.Workbooks.Add();
            Excel.Worksheet sheet = book.Worksheets[1];
            ExcelHelper.SetAllBorders(sheet.Range["B2:C3"]);
            var file = Path.Combine(Path.GetTempPath(), "SetAllBorders.xlsx");
            book.SaveAs(file);

            using (var package = new ExcelPackage(new FileInfo(file)))
            {
                var ws = package.Workbook.Worksheets[1];
                Assert.Equal(ExcelBorderStyle.Thin, ws.Cells["B2"].Style.Border.Top.Style);
                Assert.Equal(ExcelBorderStyle.Thin, ws.Cells["B2"].Style.Border.Left.Style);
                Assert.Equal(ExcelBorderStyle.Thin, ws.Cells["B2"].Style.Border.Right.Style);
                Assert.Equal(ExcelBorderStyle.Thin, ws.Cells["B2"].Style.Border.Bottom.Style);
                Assert.Equal(ExcelBorderStyle.Thin, ws.Cells["C3"].Style.Border.Bottom.Style);
                Assert.Equal(ExcelBorderStyle.None, ws.Cells["D3"].Style.Border.Left.Style);
            }
        }
    }
}
