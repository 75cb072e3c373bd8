using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Tasks;
using Xunit;

namespace TalteRo.Tests
{
    /// <summary>Record changes in one copy of a schedule whose Unique IDs are not its IDs, download the log, import it into another copy.</summary>
    public class ImportChangesTests : AddIn
    {
        /// <summary>What MS Project raises once the user has inserted a new task.</summary>
        static void RaiseProjectTaskNew(Project pj, int id) =>
            ((_EProjectApp2_ProjectTaskNewEventHandler)typeof(ApplicationClass).GetField("projectTaskNew", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null))?.Invoke(pj, id);

        static void Edit(Task t, PjField field, string value)
        {
            Assert.True(ApplicationClass.RaiseProjectBeforeTaskChange(t, field, value));
            t.SetField(field, value);
        }

        [Fact]
        public void AddedTaskRenameAndLink_RecordedInOneCopy_LandOnTheSameTasksOfACopyWithATaskDeleted()
        {
            var recorded = Open("Renumbered.xml");
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            var snag = recorded.Tasks.Add("", T("Release", recorded).ID);
            RaiseProjectTaskNew(recorded, snag.ID);
            Edit(snag, PjField.pjTaskName, "Snag inspection");
            Edit(T("Frontend", recorded), PjField.pjTaskName, "Frontend UI");
            Edit(T("Integration", recorded), PjField.pjTaskPredecessors, T("Integration", recorded).Predecessors + ",3");
            recorder.StopTrackingChanges();
            var dir = new DirectoryInfo(Path.Combine(Path.GetTempPath(), "talte-tcs-" + Guid.NewGuid().ToString("N")));
            recorder.CurrentProjectChanges.CleanChanges(recorder.Settings);
            recorder.CurrentProjectChanges.ConvertChangesToJson(dir);
            var changes = TrackedChanges.DeSerialize<ImportableChanges>(File.ReadAllText(dir.GetFiles("*.tcs").Single().FullName));

            var copy = Open("Renumbered.xml");
            T("Project Start", copy).Delete();
            var importer = Resolve<ISSIChangeImporter>();
            importer.ImportingProject = copy;
            importer.LoadUidDictionary();
            changes.CleanChangesForImport(copy, importer.GetUidDictionary(), importer.Settings, null);
            foreach (var change in changes.GetListOfAcceptableChanges().OrderBy(c => c.ChangeNumber))
            {
                var result = change is AddedPrjTask added ? importer.AcceptAddedTask(added)
                    : change is AddedPrjDependency dep ? importer.AcceptAddedDependency(dep)
                    : importer.AcceptChangedTaskField((ChangedFieldValue<IEditablePrjTask>)change);
                Assert.True(result.Success, result.Message);
            }

            Assert.Equal("Design|Requirements|Architecture|Design Review|Build|Backend|Frontend UI|Integration|Test|System Test|Snag inspection|Release",
                string.Join("|", copy.Tasks.Cast<Task>().Select(t => t.Name)));
            Assert.Equal(11, T("Frontend UI", copy).UniqueID);
            Assert.Equal("10,11FF,6", T("Integration", copy).UniqueIDPredecessors);
            dir.Delete(true);
        }
    }
}
