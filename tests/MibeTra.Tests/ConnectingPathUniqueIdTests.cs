/*
 * Types Unique IDs into the connecting path dialog and the 14-point pane on Renumbered.xml. It
 * checks that each ID resolves to the right task and that the run then uses those tasks. The path
 * result is caught through ConnectingPathRanEvent. Each view model is closed or disposed in
 * finally, so this happens even when an assertion fails.
 */
using System.Linq;
using System.Windows.Input;
using MibeTra.Events;
using MibeTra.ViewModels;
using MibeTra.ViewModels.ConnectingPath;
using MSProjectUtilities;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using Prism.Services.Dialogs;
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.ScheduleHealth.DCMA;
using Xunit;

namespace MibeTra.Tests
{
    /// <summary>
    /// The connecting path tool and the 14-point pane's critical path focus task on a schedule whose Unique IDs are
    /// not its IDs (tests/data/Renumbered.xml: UID = ID + 3), with the tasks typed in by Unique ID as the entries take them.
    /// </summary>
    public class ConnectingPathUniqueIdTests : TalteRo.Tests.AddIn
    {
        /// <summary>
        /// Registers a RegionManager singleton before any view model is resolved.
        /// </summary>
        public ConnectingPathUniqueIdTests() => Container.RegisterSingleton<IRegionManager, RegionManager>();

        [Fact]
        public void ConnectingPathTool_ConnectsTheTwoTasksEnteredByUniqueID()
        {
            Open("Renumbered.xml");
            var vm = Resolve<ConnectingPathViewModel>();
            vm.OnDialogOpened(new DialogParameters());
            try
            {
                ConnectingPath ran = null;
                Resolve<IEventAggregator>().GetEvent<ConnectingPathRanEvent>().Subscribe(p => ran = p);
                // Unique IDs 4 and 14 are IDs 1 and 11, which are Project Start and System Test.
                vm.Task1Info.UniqueID = "4";
                vm.Task2Info.UniqueID = "14";
                Assert.Equal("Project Start|System Test", vm.Task1Info.Name + "|" + vm.Task2Info.Name);
                Assert.True(vm.CanConnectingPathBeRan);

                ((ICommand)vm.RunPathAnalysisCommand).Execute(null);

                // The names are sorted because only the set of tasks on the path is asserted, not
                // their order.
                Assert.Equal(new[] { "Architecture", "Backend", "Design Review", "Frontend", "Integration", "Project Start", "Requirements", "System Test" },
                    ran.PathTasks.Select(t => t.ToString()).OrderBy(n => n));
            }
            finally { vm.OnDialogClosed(); }
        }

        [Fact]
        public void FourteenPointPane_RunsTheCriticalPathTestFromTheFocusTaskEnteredByUniqueID()
        {
            Open("Renumbered.xml");
            var vm = Resolve<BRASATEC14PointAssessmentViewModel>();
            vm.Initialize();
            try
            {
                // Unique ID mode makes 14 below mean System Test, not the task whose ID is 14.
                vm.Settings.CriticalPathSettings.TaskIdentificationMode = MSPIdentifier.UID;
                vm.Settings.CriticalPathSettings.CriticalPathMethod = CriticalPathIdentificationMethod.ExplicitItem;
                vm.CriticalPathTaskID = 14;
                Assert.True(vm.CriticalPathTaskIsValid);
                Assert.Equal("System Test", vm.CriticalPathTaskInfo.Name);

                ((ICommand)vm.RunCommand).Execute(null);

                Assert.True(vm.FourteenPointRan);
                // The audit's critical path must use the typed task as its focus.
                Assert.Equal("System Test", vm.AuditResults.CriticalPathTest.Path.PathFocusTask.Name);
            }
            finally { vm.Dispose(); }
        }
    }
}
