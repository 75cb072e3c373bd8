/*
 * Checks tools whose results show in the application's view state: the driving-path filter and the
 * selection after a trace, the status bar following each new selection, and notes cleared by the
 * sanitizer.
 */
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Ioc;
using TalteRo.DependencyAnalysis;
using TalteRo.Sanitization;
using Xunit;

namespace ElvaZa.Tests
{
    /// <summary>Jobs that rest on what MS Project does with the view's rows, the selection and the notes.</summary>
    public partial class ElvaZaTests
    {
        [Fact]
        public void DrivingPathKeepsItsFilterAndSelectsTheTaskItStartedFrom()
        {
            OpenInstead("Renumbered.xml");
            App.ActiveProject.AddCustomProperty("DP_TraceLogField", (int)PjField.pjTaskText10);
            Select("Integration");
            BehindTheCheck("OnGetDirectionalPathButtonClicked", DirectionalPathDirection.Predecessors);
            // The trace leaves exactly one AutoFilter entry in State. Its third argument is a
            // tab-separated list of unique ids.
            var filter = (object[])ApplicationClass.State.Single(k => k.Key.StartsWith("AutoFilter:")).Value;
            // Of unique ids 10 to 12, only 10 and 12 may pass the filter; 11 must not.
            Assert.Equal(new[] { "10", "12" }, filter[2].ToString().Split('\t').Intersect(new[] { "10", "11", "12" }).OrderBy(u => u));
            // After the trace, the task it started from is selected again.
            Assert.Equal("Integration", App.ActiveSelection.Tasks[1].Name);
        }

        [Fact]
        public void StatusBarFollowsTheSelectionMadeInTheSchedule()
        {
            var bar = Globals.ThisAddIn.ElvaZa.StatusBar;
            // Turned on if needed and toggled in finally, so it ends off either way.
            if (!bar.TurnedOn) bar.ToggleStatusBar();
            try
            {
                Select("Backend", "Frontend");
                Assert.Contains("Count: 2", (string)App.StatusBar);
                Select("Release");
                Assert.Contains("Count: 1", (string)App.StatusBar);
            }
            finally { bar.ToggleStatusBar(); }
        }

        [Fact]
        public void SanitizerClearsTheTasksNotesWhenAskedToClearNotes()
        {
            OpenInstead("Renumbered.xml");
            var sanitizer = AddIn.Boostrapper.Container.Resolve<IScheduleSanitizer>();
            // AllTasks, with Notes as the only field, clears every task's notes and nothing else.
            sanitizer.SanitizerSettings.SanitizationOption = OperationOption.AllTasks;
            sanitizer.SanitizerSettings.FieldsToSanitize = new[] { PjField.pjTaskNotes };
            Assert.NotEqual("", T("Requirements").Notes);
            Assert.Equal(SanitizationResult.Success, sanitizer.SanitizeSchedule().Result);
            Assert.Equal("", T("Requirements").Notes);
        }
    }
}
