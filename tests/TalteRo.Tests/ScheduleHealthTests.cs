/*
 * Runs the DCMA fourteen-point checks on the sample and exports them to Excel, then runs a
 * user-defined audit with null rules on a text field. The export is read back with EPPlus to check
 * its sheets and cells.
 */
using System;
using System.IO;
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml;
using System.Linq;
using TalteRo.ScheduleHealth;
using TalteRo.ScheduleHealth.DCMA;
using Xunit;

namespace TalteRo.Tests
{
    public class ScheduleHealthTests : AddIn
    {
        [Fact]
        public void FourteenPoint_FailsTheLagAndLinkTypePointsOfTheSample()
        {
            var runner = Resolve<IFourteenPointRunner>();
            // Each point carries the count of offending items in Numerator and the count examined
            // in Denominator.
            var r = runner.Run(Prj);
            Assert.True(r.MissingLinks.Passed);
            Assert.True(r.NegativeLag.Passed);
            Assert.False(r.PositiveLag.Passed);
            Assert.Equal(1, r.PositiveLag.Numerator);
            Assert.False(r.SSorFFDependencies.Passed);
            Assert.Equal(2, r.SSorFFDependencies.Numerator);
            Assert.False(r.FinishToStartDependencies.Passed);
            Assert.Equal(5, r.FinishToStartDependencies.Denominator);

            var file = new FileInfo(Path.Combine(Path.GetTempPath(), "dcma-" + Guid.NewGuid().ToString("N") + ".xlsx"));
            // Export returns true when it succeeds, and the file is then reopened to read its
            // sheets.
            Assert.True(r.ExportToExcel(file, Prj, new PjField[0]));
            using (var package = new ExcelPackage(file))
            {
                var ws = package.Workbook.Worksheets["Summary"];
                // The detail sheets follow Summary in this order, and the failed finish-to-start
                // point has no sheet of its own.
                Assert.Equal("Summary,Positive Lag,SS or FF Dependencies,High Baseline Duration,No Work or Cost", string.Join(",", package.Workbook.Worksheets.Select(w => w.Name)));
                Assert.Equal("Positive Lag", ws.Cells["A5"].Text);
                // Row 5 of Summary is the Positive Lag line, and column C holds its count of 1,
                // matching the Numerator.
                Assert.Equal("1", ws.Cells["C5"].Text);
                // One data row below the header, matching the single link with positive lag.
                Assert.Equal(1, package.Workbook.Worksheets["Positive Lag"].Dimension.End.Row - 1);
            }
        }

        [Fact]
        public void UserDefinedAudit_IsNullPassesBlankValuesAndIsNotNullPassesFilledOnes()
        {
            T("Backend").Text1 = "Owner";
            T("Frontend").Text1 = "";
            foreach (var (rule, backendPasses) in new[] { (AuditRule.IsNull, false), (AuditRule.IsNotNull, true) })
            {
                var audit = new SSIUserDefinedTaskAudit { Name = "Owner check", AuditCriteria = { new SSIAuditCriteria { ProjectField = PjField.pjTaskText1, Rule = rule, Value = new SSIAuditValue { Rule = BRASATECAuditValueRule.UseStringValues, StringValue = "" } } } };
                // Blank Frontend passes IsNull and fails IsNotNull, and Backend's "Owner" does the
                // reverse, so the expected pair flips with each rule.
                Assert.Equal((backendPasses, !backendPasses), (audit.Run(T("Backend")).Passed, audit.Run(T("Frontend")).Passed));
            }
        }
    }
}
