/*
 * Runs the schedule risk tool on the sample with Release as the key event and System Test given
 * best and worst durations. It covers a repeated seeded run and its worksheet export, the refusal
 * of an inverted range, and the sensitivity analysis with its exported sheet.
 */
using System;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using TalteRo.RiskAssessments;
using Xunit;

namespace TalteRo.Tests
{
    public class RiskAssessmentTests : AddIn
    {
        /// <summary>The tool on the sample with Release flagged as key event and System Test's best and worst cases set.</summary>
        BRASATECScheduleRiskTool Tool(string bestCase, string worstCase)
        {
            var tool = Resolve<BRASATECScheduleRiskTool>();
            tool.Settings.ChangeProject(Prj);
            T("Release").SetField(PjField.pjTaskFlag10, "Yes");
            T("System Test").SetField(PjField.pjTaskDuration2, bestCase);
            T("System Test").SetField(PjField.pjTaskDuration3, worstCase);
            return tool;
        }

        [Fact]
        public void ScheduleRisk_WithASeedSpreadsTheKeyEventOverTheUncertainRange()
        {
            var tool = Tool("3d", "8d");

            // The second argument is the run count and the third is held fixed. So the hits must
            // add up to 300, and a second call must give the same string.
            string Run() => string.Join(",", tool.RunScheduleRiskAssessment(Prj, 300, 11).KeyEvents.Single().HitDatesInfo
                .OrderBy(h => h.HitDate).Select(h => h.HitDate.ToString("MM-dd") + ":" + h.Occurances));

            var first = Run();
            var hits = first.Split(',').Select(x => x.Split(':')).ToList();
            Assert.Equal(300, hits.Sum(h => int.Parse(h[1])));
            Assert.True(hits.Count > 2);
            // InRange compares the MM-dd strings ordinally, which orders the dates correctly
            // within one year.
            Assert.All(hits, h => Assert.InRange(h[0], "02-10", "02-17"));
            Assert.Equal("02-12", hits.OrderByDescending(h => int.Parse(h[1])).First()[0]);
            Assert.Equal(first, Run());

            using (var package = new OfficeOpenXml.ExcelPackage())
            {
                var ws = tool.RunScheduleRiskAssessment(Prj, 300, 11).KeyEvents.Single().AddSRAWorksheetToPackage(package, 300);
                // The table's row count less its header row gives one row per distinct hit date.
                Assert.Equal(hits.Count, ws.Tables.Single().Address.Rows - 1);
                Assert.Single(ws.Drawings);
            }
        }

        [Fact]
        public void ScheduleRisk_RefusesABestCaseAboveTheWorstCase()
        {
            var tool = Tool("8d", "3d");

            // A best case above the worst case must throw rather than produce results.
            Assert.Throws<RiskAnalysisNetworkException>(() => tool.RunScheduleRiskAssessment(Prj, 10, 1));
        }

        [Fact]
        public void Sensitivity_ListsTheUncertainTaskAndExportsItsSheet()
        {
            var tool = Tool("3d", "8d");

            var result = tool.RunSensitivityAnalysis(Prj).KeyEventResults.Single();
            var book = new NetOffice.ExcelApi.Application().Workbooks.Add();
            result.AddResultsAsNewWorksheetInSpreadsheet(book);

            var sheet = book.Worksheets.Cast<NetOffice.ExcelApi.Worksheet>().Single();
            var task = result.SensitiveTasks.Single();
            Assert.Equal("System Test", task.Name);
            // Risk of 3 days and opportunity of 2 days add up to the 5-day spread between 3d and
            // 8d.
            Assert.Equal(3, task.RiskDays);
            Assert.Equal(2, task.OpportunityDays);
            Assert.Equal("12 - Release", sheet.Name);
            Assert.Equal(new object[] { 11, "System Test", new DateTime(2025, 2, 10, 17, 0, 0), new DateTime(2025, 2, 17, 17, 0, 0) },
                Enumerable.Range(1, 4).Select(c => sheet.Cells[2, c].Value));
        }
    }
}
