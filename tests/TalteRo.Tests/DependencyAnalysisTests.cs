/*
 * Runs three dependency-analysis tools on the sample: the connecting path between two tasks, a
 * trace run that clears earlier logs, and the path slack tolerance range.
 */
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using Xunit;

namespace TalteRo.Tests
{
    public class DependencyAnalysisTests : AddIn
    {
        [Fact]
        public void ConnectingPath_IsTheSameWhenTheLaterTaskIsGivenFirst()
        {
            var controller = Resolve<ConnectingPathController>();
            controller.Settings.SetProject(Prj);
            var path = controller.GetConnectingPath2(Prj, T("Integration"), T("Backend"));

            // Names are sorted before comparing, so only the set of tasks on the path counts, not
            // the order the path gives them in.
            Assert.Equal(new[] { "Backend", "Frontend", "Integration" }, path.PathTasks.Select(t => t.ToString()).OrderBy(n => n));
        }

        [Fact]
        public void TraceAnalysis_ClearsPriorLogsWithNoDrivingSlackLogField()
        {
            var settings = Resolve<ITraceToolsSettings>();
            settings.TraceLogField = App.GetMSPField(PjField.pjTaskText10);
            settings.DrivingSlackLogField = null;
            settings.ClearPriorLogs = true;
            T("Release").Text10 = "Primary";
            // Release holds an earlier log in Text10 that must be blanked even though no driving
            // slack field is set; Integration's row is selected before the run.
            App.SelectRow(T("Integration").ID, false, 1, null, null);

            var result = Resolve<ITraceToolsController>().RunTraceAnalysis();

            Assert.Equal(TraceAnalysisAttemptResult.Success, result.AttemptResult);
            Assert.Equal("", T("Release").Text10);
        }

        [Fact]
        public void PathSlackTolerance_KeepsARangeBelowZero()
        {
            var tolerance = new PathSlackToleranceSettings(-5, -2, null);

            // Both bounds stay negative as given rather than being clamped to zero.
            Assert.Equal((-5d, -2d), (tolerance.Min, tolerance.Max));
        }
    }
}
