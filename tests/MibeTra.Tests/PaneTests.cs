/*
 * Runs several panes through their view models and one editor, checking the lists, filters and
 * stored values they produce. These are the change recorder summary, the 14-point pane, the
 * summarisation options, the change importer page and the change details link. Each test resolves
 * what it needs from the container and disposes initialised view models in finally.
 */
using System.Linq;
using System.Windows.Input;
using Microsoft.Office.Interop.MSProject;
using MibeTra.Models;
using MibeTra.ViewModels;
using MibeTra.ViewModels.MultiProject;
using Prism.Ioc;
using Prism.Regions;
using TalteRo.ChangeTracking;
using Xunit;

namespace MibeTra.Tests
{
    /// <summary>
    /// The task panes' view models (14-point assessment, toolbox, change recorder) run over the sample schedule with no WPF window.
    /// </summary>
    public class PaneTests : TalteRo.Tests.AddIn
    {
        public PaneTests() => Container.RegisterSingleton<IRegionManager, RegionManager>();

        [Fact]
        public void RecorderPane_ShowsARecordedFieldChangeUnderItsTask()
        {
            var recorder = Resolve<ISSIChangeRecorder>();
            // Tracking starts before the change event is raised, so the Text2 edit gets recorded.
            recorder.StartTrackingChanges();
            Assert.True(ApplicationClass.RaiseProjectBeforeTaskChange(T("Backend"), PjField.pjTaskText2, "Slipped"));
            T("Backend").Text2 = "Slipped";
            var vm = Resolve<ChangeRecorderSummaryViewModel>();
            vm.Initialize();
            try
            {
                // The flattened tree lists the root, the task group, Backend by its ID 7, the
                // field group and the field.
                Assert.Equal("Tracked Changes|Changed Tasks|7|Changed Fields|Text2", string.Join("|", vm.TrackedChangeHieracrchicalItems.Select(i => i.Name)));
            }
            finally { vm.Dispose(); recorder.StopTrackingChanges(); }
        }

        [Fact]
        public void FourteenPointPane_ShowPathBeforeAnyRunFiltersToTheCriticalTasks()
        {
            var vm = Resolve<BRASATEC14PointAssessmentViewModel>();
            vm.Initialize();
            try
            {
                ((ICommand)vm.ShowCriticalPathTestPathCommand).Execute(null);
                // The third argument of the Critical AutoFilter entry is Yes, so the filter shows
                // critical tasks even though no assessment has run.
                Assert.Equal("Yes", ((object[])ApplicationClass.State["AutoFilter:Critical"])[2]);
            }
            finally { vm.Dispose(); }
        }

        [Fact]
        public void SummarizationOptions_AnEmptiedCodeFieldSelectionKeepsTheStoredCodeField()
        {
            var vm = Resolve<SyncRemoteProjectsHammockOptionsViewModel>();
            vm.SelectedSummarizationCodeField = vm.TextFields.First(f => f.FieldConstant == PjField.pjTaskText5);
            // Clearing the selection must not clear the stored field, which stays Text5.
            vm.SelectedSummarizationCodeField = null;
            Assert.Equal(PjField.pjTaskText5, vm.Syncer.SummarizationOptions.CodeField);
        }

        [Fact]
        public void TaskChangesPage_ListsTheChildrenOnceWhenOpenedAgain()
        {
            var task = new TrackedChangeHierarchicalItem { Name = "7" };
            task.Add(new TrackedChangeHierarchicalItem { Name = "Text2" });
            var parameters = new NavigationParameters();
            parameters.Add("AllChanges", new[] { task });
            parameters.Add("CurrentChange", task);
            var vm = Resolve<ChangeImporterTaskChangesPageViewModel>();
            vm.OnNavigatedTo(new NavigationContext(null, parameters));
            // Navigating a second time with the same parameters must not add the children again.
            vm.OnNavigatedTo(new NavigationContext(null, parameters));
            Assert.Equal("Text2", string.Join("|", vm.TrackedChangeHieracrchicalItems.Select(i => i.Name)));
        }

        [Fact]
        public void DetailsLink_OnAGroupRowWithNoTrackedChangeShowsTheDescriptionWindow()
        {
            var shown = "";
            using (var timer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                // The WinForms timer ticks on this thread's message loop, which a modal dialog
                // keeps running, so the tick can close the window being waited on.
                timer.Tick += (s, e) =>
                {
                    // ToList copies the open modal forms first, because closing one changes
                    // OpenForms; each title is appended as its form closes.
                    foreach (var f in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.Modal).ToList())
                    {
                        shown += f.Text;
                        f.Close();
                    }
                };
                timer.Start();
                new TrackedChangeMoreInformationLinkEditor().ShowDialog(new TrackedChangeHierarchicalItem { Name = "Changed Tasks" });
            }
            // Exactly one modal window, titled Change Description, must have been shown.
            Assert.Equal("Change Description", shown);
        }
    }
}
