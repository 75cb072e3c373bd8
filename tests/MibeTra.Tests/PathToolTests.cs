/*
 * Runs the directional and connecting path dialogs through their view models on the sample
 * schedule. Tasks are selected by name the way a user selects rows, then the run command is
 * executed and the result is caught from the event each tool publishes. Each Run helper holds the
 * checks, and the test around it opens and closes the dialog.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using MibeTra.Events;
using MibeTra.Models;
using MibeTra.ViewModels.ConnectingPath;
using MibeTra.ViewModels.DirectionalPath;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using Prism.Services.Dialogs;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.DependencyAnalysis.DirectionalPath;
using Xunit;

namespace MibeTra.Tests
{
    /// <summary>
    /// The path tools' dialogs as the ribbon opens them, run through their view models over the
    /// sample schedule with no WPF window.
    /// </summary>
    public class PathToolTests : TalteRo.Tests.AddIn
    {
        public PathToolTests() => Container.RegisterSingleton<IRegionManager, RegionManager>();

        /// <summary>
        /// Selects the row numbered by the task's ID, with RowRelative false so the number is
        /// absolute.
        /// </summary>
        void Select(string name) => App.SelectRow(T(name).ID, false, 1, null, null);

        [Fact]
        public void DirectionalPathTool_RunsTheDrivingPathOfTheSelectedTask()
        {
            var vm = Resolve<DirectionalPathViewModel>();
            vm.OnDialogOpened(new DialogParameters());
            try { Run(vm); } finally { vm.OnDialogClosed(); }
        }

        void Run(DirectionalPathViewModel vm)
        {
            var settings = Resolve<DirectionalPathController>().Settings;
            // Predecessor direction, completed tasks included and no tab switch, so the path
            // depends only on the selected task.
            settings.PathDirection = DirectionalPathDirection.Predecessors;
            settings.ExcludeCompletedTasks = false;
            settings.AutomaticallyNavigateToPathAnalysisTab = false;
            List<MultiDirectionalPath> ran = null;
            Resolve<IEventAggregator>().GetEvent<DirectionalPathRanEvent>().Subscribe(p => ran = p);
            Select("Release");

            ((ICommand)vm.RunPathAnalysisCommand).Execute(null);

            // Tasks print as ID - Name, running from Release back to Project Start.
            Assert.Equal("12 - Release|11 - System Test|9 - Integration|7 - Backend|5 - Design Review|4 - Architecture|3 - Requirements|1 - Project Start",
                string.Join("|", ran.Single().BackwardPath.PrimaryPath.PathTasks.Select(t => t.ToString())));
        }

        [Fact]
        public void ConnectingPathTool_ConnectsTheTwoTasksPickedFromTheSelection()
        {
            var vm = Resolve<ConnectingPathViewModel>();
            vm.OnDialogOpened(new DialogParameters());
            try { Run(vm); } finally { vm.OnDialogClosed(); }
        }

        void Run(ConnectingPathViewModel vm)
        {
            ConnectingPath ran = null;
            Resolve<IEventAggregator>().GetEvent<ConnectingPathRanEvent>().Subscribe(p => ran = p);
            Select("Design Review");
            ((ICommand)vm.SetTaskCommand).Execute("1");
            Select("Release");
            ((ICommand)vm.SetTaskCommand).Execute("2");

            ((ICommand)vm.RunPathAnalysisCommand).Execute(null);

            // Only the set of path tasks is compared, so the names are sorted.
            Assert.Equal(new[] { "Backend", "Design Review", "Frontend", "Integration", "Release", "System Test" },
                ran.PathTasks.Select(t => t.ToString()).OrderBy(n => n));
        }
    }
}
