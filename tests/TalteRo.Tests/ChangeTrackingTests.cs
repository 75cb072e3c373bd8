/*
 * Checks what the change recorder logs when the host raises its before-change events. An edit that
 * keeps a task's value is not logged, and a baseline save keeps its two rollup options apart.
 */
using System;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking;
using Xunit;

namespace TalteRo.Tests
{
    public class ChangeTrackingTests : AddIn
    {
        [Fact]
        public void Recorder_IgnoresAnEditThatKeepsTheValue()
        {
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            // The name raised is the task's current name, so nothing changes.
            ApplicationClass.RaiseProjectBeforeTaskChange(T("Backend"), PjField.pjTaskName, "Backend");

            Assert.Empty(recorder.CurrentProjectChanges.ChangedTasks);
        }

        [Fact]
        public void Recorder_KeepsEachBaselineRollupOptionUnderItsOwnName()
        {
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            // What the host raises when the user saves the baseline for all tasks, rolled up to all summary tasks only.
            ((Delegate)typeof(ApplicationClass).GetField("projectBeforeSaveBaseline", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null))
                .DynamicInvoke(Prj, false, PjBaselines.pjBaseline, PjSaveBaselineFrom.pjCopyCurrent, PjSaveBaselineTo.pjIntoBaseline, true, true, false, new EventInfoClass());

            // Single fails if the save was logged more or less than once. The two asserts show the
            // options are neither swapped nor merged.
            var saved = recorder.CurrentProjectChanges.SetBaselinePlans.Single();
            Assert.True(saved.RollupToAllSummaryTasks);
            Assert.False(saved.RollupToSelectedSummaryTasks);
        }
    }
}
