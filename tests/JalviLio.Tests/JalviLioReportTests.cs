/*
 * Closes the macro xlam first, then checks that the performance reports job reopens it as exactly
 * one extra workbook. It also checks that ShowPerformanceReportsTool is the last macro Excel ran.
 */
using System.Linq;
using JalviLio.Utilities;
using Xunit;

namespace JalviLio.Tests
{
    public partial class JalviLioTests
    {
        [Fact]
        public void PerformanceReports_OpensTheClosedXlamAndRunsItsMacro()
        {
            TaskSheet();
            XlUpdateHelper.CloseXlam();
            int books = Excel.Workbooks.Count;
            Assert.Equal(MacroResult.Success, AddIn.VBAMacros.OpenPerformanceReportsTool());
            Assert.Equal(books + 1, Excel.Workbooks.Count);
            Assert.Equal(BRASATECExcelVBA.XLAM_FILE_NAME + "!ShowPerformanceReportsTool", Excel.RanMacros.Last());
        }
    }
}
