/*
 * Exercises the MSProjectUtilities helpers for fields, dependencies, durations, finish dates,
 * enterprise fields and read-only snapshots against the sample schedule. xUnit builds a new
 * instance for each test. The constructor therefore opens a fresh GUID-named temp copy of the
 * sample, and Dispose closes it unsaved and deletes the file, so one test's task edits never reach
 * another. Tasks and links are found by name through T and Link. The expected numbers rest on the
 * sample's 480-minute working day.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Proxies;
using Xunit;
using Task = Microsoft.Office.Interop.MSProject.Task;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MSProjectUtilities.Tests
{
    /// <summary>
    /// The MSProjectUtilities rules the MS Project add-in's jobs rest on, run on a fresh copy of
    /// examples/Sample.xml opened through the stand-in's Application.FileOpen.
    /// </summary>
    public class SampleScheduleTests : IDisposable
    {
        readonly Application app = new ApplicationClass();
        readonly Project prj;
        readonly string copy;

        public SampleScheduleTests()
        {
            copy = Path.Combine(Path.GetTempPath(), "msputilities-" + Guid.NewGuid().ToString("N") + ".xml");
            // SourceFile returns this file's compile-time path, so examples/Sample.xml is found
            // two folders above the test folder.
            File.Copy(Path.Combine(Path.GetDirectoryName(SourceFile()), "..", "..", "examples", "Sample.xml"), copy);
            Assert.True(app.FileOpen(copy));
            prj = app.ActiveProject;
        }

        /// <summary>
        /// Closing without saving and then deleting the copy leaves both the sample and the temp
        /// folder as they were.
        /// </summary>
        public void Dispose() { app.FileCloseEx(PjSaveType.pjDoNotSave); File.Delete(copy); }

        static string SourceFile([CallerFilePath] string path = null) => path;

        /// <summary>
        /// The null check skips empty entries in the task collection, and the first task with the
        /// given name is used.
        /// </summary>
        Task T(string name) => prj.Tasks.Cast<Task>().First(t => t != null && t.Name == name);

        /// <summary>
        /// Finds the link into the second task whose predecessor is the first; First throws if
        /// there is no such link.
        /// </summary>
        TaskDependency Link(string from, string to) => T(to).PredecessorDependencies().First(d => d.From.Name == from);

        [Fact]
        public void SetField2_WritesTextAndParsedFlagByPjField()
        {
            var t = T("Backend");
            t.SetField2(PjField.pjTaskText1, "Phase X");
            t.SetField2(PjField.pjTaskFlag2, "Yes");
            Assert.Equal("Phase X", t.GetField(PjField.pjTaskText1));
            Assert.True(t.Flag2);
        }

        [Fact]
        public void TrySetField2_ReportsAnUnparsableFlagAsFailure()
        {
            // maybe is not a flag value, so TrySetField2 returns false and Flag2 stays false.
            Assert.False(T("Backend").TrySetField2(PjField.pjTaskFlag2, "maybe"));
            Assert.False(T("Backend").Flag2);
        }

        [Fact]
        public void DrivingSlack_IsZeroForTheDrivingLinkAndWorkingTimeForTheOther()
        {
            // Backend drives both of its successors, so both links have no slack. Frontend to
            // Integration has 4 working days, 1920 minutes at 480 a day.
            Assert.Equal(0, Link("Backend", "Integration").DrivingSlack());
            Assert.Equal(0, Link("Backend", "Frontend").DrivingSlack());
            Assert.Equal(4 * 480, Link("Frontend", "Integration").DrivingSlack());
        }

        [Fact]
        public void LagString_FormatsTheLinkLagWithTheProjectsDayLabel()
        {
            // The Backend to Frontend lag comes out as 2 followed by the day label d.
            Assert.Equal("2d", Link("Backend", "Frontend").LagString());
        }

        [Fact]
        public void DependencyText_SplitsTypeAndLag()
        {
            Assert.Equal(PjTaskLinkType.pjStartToStart, MSPDependencyUtilities.GetDependencyType("7SS+2d"));
            Assert.Equal("-1d", MSPDependencyUtilities.GetDependencyLagString("7FF-1d"));
            // Even with no lag text, the combined string keeps the plus sign after SF.
            Assert.Equal("SF+", MSPDependencyUtilities.CombineDependencyTypeAndLagString(PjTaskLinkType.pjStartToFinish, ""));
        }

        [Fact]
        public void DurationText_ConvertsWorkingAndElapsedUnits()
        {
            // 2.5 working days at 480 minutes is 1200, with the trailing ? marking an estimate.
            // 3ed counts 24-hour elapsed days, giving 4320. A bare 2 is read as days, giving 960.
            Assert.Equal(1200, MSPDurationUtilities.ConvertDurationStringToDurationMinutes("2.5d?", prj));
            Assert.Equal(3 * 1440, MSPDurationUtilities.ConvertDurationStringToDurationMinutes("3ed", prj));
            Assert.Equal(960, MSPDurationUtilities.ConvertDurationStringToDurationMinutes("2", prj));
            // 2160 minutes divided by 1440 per elapsed day is 1.5, written with ed and a ? for the
            // estimated unit.
            Assert.Equal("1.5ed?", MSPDurationUtilities.ConvertDurationMinutesToDurationString(2160, PjFormatUnit.pjElapsedDaysEstimated, prj));
        }

        [Fact]
        public void DurationText_KeepsFractionsOfHoursAndDecimalCommas()
        {
            // 90 minutes at 60 per hour keeps its fraction as 1.5 hours. The comma in 2,5d is read
            // as a decimal point, giving 2.5 days, or 1200 minutes.
            Assert.Equal(1.5, MSPDurationUtilities.ConvertMinutesToPrjDuration(90, PjFormatUnit.pjHours, prj));
            Assert.Equal(1200, MSPDurationUtilities.ConvertDurationStringToDurationMinutes("2,5d", prj));
        }

        [Fact]
        public void EnterpriseProjectDateField_IsADate()
        {
            Assert.Equal(PrimativeFieldDataType.Date, MSPFieldHelper.GetLocalFieldPrimativeDataType(PjField.pjTaskEnterpriseProjectDate1));
        }

        [Fact]
        public void AssignmentTaskOutlineNumberField_IsTextLikeTheTaskField()
        {
            Assert.Equal(PrimativeFieldDataType.Text, MSPFieldHelper.GetLocalFieldPrimativeDataType(PjField.pjTaskOutlineNumber));
            Assert.Equal(PrimativeFieldDataType.Text, Utilities.MSPAssignmentUtilities.GetAssignmentFieldFieldDataType(PjAssignmentField.pjAssignmentTaskOutlineNumber));
            Assert.Equal(PrimativeFieldDataType.Text, Utilities.MSPAssignmentUtilities.GetAssignmentFieldFieldDataType(PjAssignmentField.pjAssignmentTaskOutlineNumber, PjResourceTypes.pjResourceTypeWork));
        }

        [Fact]
        public void AdjustTaskFinishDate_ShortensByTheWorkingTimeRemoved()
        {
            var t = T("Backend");
            // Backend runs 4800 minutes, 10 working days. The new finish removes two working days,
            // 960 minutes, which leaves 3840.
            var result = MSPTaskUtilities.AdjustTaskFinishDate(t, new DateTime(2025, 1, 28, 17, 0, 0));
            Assert.True(result.Success, result.Message);
            Assert.Equal(4800 - 960, Convert.ToInt32(t.Duration));
        }

        [Fact]
        public void AdjustTaskFinishDate_RefusesSummaryAndEarlierThanStart()
        {
            // Build is a summary task, and the second date falls before Backend starts, so both
            // calls must report failure.
            Assert.False(MSPTaskUtilities.AdjustTaskFinishDate(T("Build"), new DateTime(2025, 2, 1)).Success);
            Assert.False(MSPTaskUtilities.AdjustTaskFinishDate(T("Backend"), new DateTime(2025, 1, 16)).Success);
        }

        [Fact]
        public void LoadAllPWAEnterpriseFields_MapsServerFieldTypesAndEntities()
        {
            // The helper reads CustomFields.json from the folder passed to it, here a new
            // GUID-named temp folder.
            var server = Path.Combine(Path.GetTempPath(), "msputilities-pwa-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(server);
            File.WriteAllText(Path.Combine(server, "CustomFields.json"),
                @"[{""Name"":""Cost Center"",""FieldType"":""TEXT"",""EntityType"":{""Name"":""Task""}},
                   {""Name"":""Budget"",""FieldType"":""COST"",""EntityType"":{""Name"":""Project""}},
                   {""Name"":""Skill"",""FieldType"":""DURATION"",""EntityType"":{""Name"":""Resource""}}]");
            var helper = new ProjectServer.ProjectServerHelper(null, new MSPApp(app), null, null);
            var fields = helper.LoadAllPWAEnterpriseFields(server);
            // The fields keep the file's order. The upper-case FieldType names become Text, Cost
            // and Duration, and EntityType.Name becomes the entity.
            Assert.Equal(new[] { "Cost Center:Task:Text", "Budget:Project:Cost", "Skill:Resource:Duration" },
                fields.Select(f => $"{f.Name}:{f.Entity}:{f.DataType}"));
        }

        [Fact]
        public void TaskResumeDateFromAssignments_FallsBackToTheTaskResumeWhenNoAssignmentRemains()
        {
            var t = T("Backend");
            t.Resume = new DateTime(2025, 1, 21, 8, 0, 0);
            // Once every assignment's remaining work is zero, the result must be the task's own
            // Resume.
            foreach (Assignment a in t.Assignments) a.RemainingWork = 0;
            Assert.Equal(new DateTime(2025, 1, 21, 8, 0, 0), MSPTaskUtilities.GetTaskResumeDateFromAssignments(t));
        }

        [Fact]
        public void ReadOnlyTask_KeepsTheValuesOfWhenItWasTaken()
        {
            var t = T("Frontend");
            var snapshot = new ReadOnlyTask(t);
            var listed = prj.Tasks.ToReadOnlyTaskList().Single(r => r.UniqueID == t.UniqueID);
            t.Name = "Renamed";
            Assert.Equal("Frontend", snapshot.Name);
            Assert.Equal("Frontend", listed.Name);
            // Frontend's 3840 minutes is 8 working days, and SourceObject must still point at the
            // live task.
            Assert.Equal(3840, Convert.ToInt32(snapshot.Duration));
            Assert.Same(t, snapshot.SourceObject);
        }
    }
}
