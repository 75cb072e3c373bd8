using System.Linq;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.DependencyAnalysis.DirectionalPath;
using Xunit;

namespace TalteRo.Tests
{
    public class DependencyAnalysisTests : AddIn
    {
        [Fact]
        public void DrivingPath_OfReleaseRunsBackOverLinksWithLags()
        {
            var controller = Resolve<DirectionalPathController>();
            controller.Settings.SetProject(Prj);
            controller.Settings.PathDirection = DirectionalPathDirection.Predecessors;
            controller.Settings.ExcludeCompletedTasks = false;
            var path = controller.GetDirectionalPath(T("Release"));
            var names = path.BackwardPath.PrimaryPath.PathTasks.Select(t => t.ToString()).ToList();
            Assert.Equal("12 - Release|11 - System Test|9 - Integration|7 - Backend|5 - Design Review|4 - Architecture|3 - Requirements|1 - Project Start", string.Join("|", names));
        }
    
        [Fact]
        public void ConnectingPath_BetweenDesignReviewAndReleaseHoldsTheTasksLinkingThem()
        {
            var controller = Resolve<ConnectingPathController>();
            controller.Settings.SetProject(Prj);
            var path = controller.GetConnectingPath2(Prj, T("Design Review"), T("Release"));
            Assert.Equal(new[] { "Backend", "Design Review", "Frontend", "Integration", "Release", "System Test" },
                path.PathTasks.Select(t => t.ToString()).OrderBy(n => n));
        }

        [Fact]
        public void ConnectingPath_IsTheSameWhenTheLaterTaskIsGivenFirst()
        {
            var controller = Resolve<ConnectingPathController>();
            controller.Settings.SetProject(Prj);
            var path = controller.GetConnectingPath2(Prj, T("Integration"), T("Backend"));

            Assert.Equal(new[] { "Backend", "Frontend", "Integration" }, path.PathTasks.Select(t => t.ToString()).OrderBy(n => n));
        }
    }
}
