/*
 * Tests moving recorded changes between copies of a schedule. Edits made in one copy are raised as
 * the host's events and logged, then written out and read back as a change file. The changes are
 * then accepted one by one into another copy whose tasks or resources sit at different IDs. The
 * checks show that tasks, links and assignments are matched by Unique ID rather than by position,
 * and that a change whose target is gone fails instead of landing elsewhere. The helpers must run
 * in this order: start recording, edit, Download, then ImportAll on a fresh copy.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Tasks;
using Xunit;

namespace TalteRo.Tests
{
    /// <summary>Record changes in one copy of a schedule whose Unique IDs are not its IDs, download the log, import it into another copy.</summary>
    public class ImportChangesTests : AddIn
    {
        /// <summary>What MS Project raises on a user's edit: the stand-in's handlers of that event (its field name), given the event's arguments.</summary>
        static void Raise(string handlers, params object[] args) =>
            ((Delegate)typeof(ApplicationClass).GetField(handlers, BindingFlags.NonPublic | BindingFlags.Static).GetValue(null))?.DynamicInvoke(args);

        /// <summary>
        /// The value is written only after the before-change handlers return true, so the task
        /// still holds its old value while the recorder logs the edit.
        /// </summary>
        static void Edit(Task t, PjField field, string value)
        {
            Assert.True(ApplicationClass.RaiseProjectBeforeTaskChange(t, field, value));
            t.SetField(field, value);
        }

        /// <summary>Runs the action, closing each message box that it shows; returns their texts.</summary>
        static string MessagesShown(Action action)
        {
            var shown = "";
            // A WinForms timer ticks on this thread's message loop, which a modal box keeps
            // pumping, so each box the action shows is closed from inside its own loop. If no box
            // is shown, the result stays empty.
            using (var timer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    foreach (var f in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.Modal).ToList())
                    {
                        // The box's text is read by reflection from a private field; if that field
                        // is absent, only the title is kept.
                        shown += f.Text + ": " + f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(f) + "\n";
                        f.Close();
                    }
                };
                timer.Start();
                action();
            }
            return shown;
        }

        /// <summary>A copy of Crew.xml where Frame walls is Crane's (resource ID 2, Unique ID 3).</summary>
        Project CraneOnFrameWalls()
        {
            var p = Open("Crew.xml");
            // The resource is set by Unique ID, so Crane is put on the task, not whichever
            // resource has ID 3.
            T("Frame walls", p).Assignments.Cast<Assignment>().Single().ResourceUniqueID = 3;
            return p;
        }

        /// <summary>Stops recording, writes the cleaned change log and reads it back as the importer's browse page does.</summary>
        static ImportableChanges Download(ISSIChangeRecorder recorder)
        {
            // Recording stops before the log is cleaned and written, so no later edit joins it.
            recorder.StopTrackingChanges();
            var dir = new DirectoryInfo(Path.Combine(Path.GetTempPath(), "talte-tcs-" + Guid.NewGuid().ToString("N")));
            recorder.CurrentProjectChanges.CleanChanges(recorder.Settings);
            recorder.CurrentProjectChanges.ConvertChangesToJson(dir);
            // Single requires the write to leave exactly one .tcs file in the new folder, and the
            // folder is deleted once it has been read.
            var changes = TrackedChanges.DeSerialize<ImportableChanges>(File.ReadAllText(dir.GetFiles("*.tcs").Single().FullName));
            dir.Delete(true);
            return changes;
        }

        /// <summary>Accepts every change of the log in the copy, in change-number order, as the summary page's Accept All does.</summary>
        void ImportAll(ImportableChanges changes, Project copy)
        {
            var importer = Resolve<ISSIChangeImporter>();
            importer.ImportingProject = copy;
            // The Unique ID dictionary is loaded before it is read. Cleaning is given the copy and
            // that dictionary before any change is accepted.
            importer.LoadUidDictionary();
            changes.CleanChangesForImport(copy, importer.GetUidDictionary(), importer.Settings, null);
            // Changes are replayed in change-number order, so a task is added before a later
            // rename or link refers to it.
            foreach (var change in changes.GetListOfAcceptableChanges().OrderBy(c => c.ChangeNumber))
            {
                // A change of any other kind falls through to the final cast and throws, which
                // fails the test.
                var result = change is AddedPrjTask added ? importer.AcceptAddedTask(added)
                    : change is AddedPrjDependency dep ? importer.AcceptAddedDependency(dep)
                    : change is AddedPrjAssignment asg ? importer.AcceptAddedAssignment(asg)
                    : change is DeletedPrjAssignment gone ? importer.AcceptDeletedAssignment(gone)
                    : change is ChangedFieldValue<IEditablePrjAssignment> field ? importer.AcceptChangedAssignmentField(field)
                    : importer.AcceptChangedTaskField((ChangedFieldValue<IEditablePrjTask>)change);
                // The importer's message becomes the failure text.
                Assert.True(result.Success, result.Message);
            }
        }

        [Fact]
        public void AddedTaskRenameAndLink_RecordedInOneCopy_LandOnTheSameTasksOfACopyWithATaskDeleted()
        {
            var recorded = Open("Renumbered.xml");
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            // Tasks.Add with Release's ID inserts the new task above Release, matching its place
            // in the expected order.
            var snag = recorded.Tasks.Add("", T("Release", recorded).ID);
            Raise("projectTaskNew", recorded, snag.ID);
            Edit(snag, PjField.pjTaskName, "Snag inspection");
            Edit(T("Frontend", recorded), PjField.pjTaskName, "Frontend UI");
            // Appends a link to task ID 3 of the recorded copy to Integration's existing
            // predecessors.
            Edit(T("Integration", recorded), PjField.pjTaskPredecessors, T("Integration", recorded).Predecessors + ",3");
            // Count + 1 appends Handover after the last row.
            var handover = recorded.Tasks.Add("", recorded.Tasks.Count + 1);
            Raise("projectTaskNew", recorded, handover.ID);
            Edit(handover, PjField.pjTaskName, "Handover");
            var changes = Download(recorder);
            // A task added below a blank row is logged with no task above it.
            changes.AddedTasks.Values.Single(t => t.Name.Contains("Handover")).AboveTrackingUniqueID = null;

            var copy = Open("Renumbered.xml");
            // Deleting a task shifts every later ID in the copy, so any change applied by ID would
            // land one row off.
            T("Project Start", copy).Delete();
            ImportAll(changes, copy);

            Assert.Equal("Design|Requirements|Architecture|Design Review|Build|Backend|Frontend UI|Integration|Test|System Test|Snag inspection|Release|Handover",
                string.Join("|", copy.Tasks.Cast<Task>().Select(t => t.Name)));
            // The renamed task keeps Unique ID 11, which shows the rename reached the same task
            // despite the shifted IDs.
            Assert.Equal(11, T("Frontend UI", copy).UniqueID);
            // Predecessors are read by Unique ID. The link that was added by ID 3 in the recorded
            // copy must appear here as 6, next to 10 and 11FF.
            Assert.Equal("10,11FF,6", T("Integration", copy).UniqueIDPredecessors);
        }

        [Fact]
        public void WorkChangeAndNewAssignment_OnResourcesWhoseUniqueIDsAreNotTheirIDs_ImportAsChangeAndAddition()
        {
            var recorded = Open("Crew.xml");
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            var crewA = T("Frame walls", recorded).Assignments.Cast<Assignment>().Single();
            // Each assignment edit first raises the before-change event with the new value and
            // then writes it, as Edit does for tasks.
            Raise("projectBeforeAssignmentChange", crewA, PjAssignmentField.pjAssignmentWork, "40h", false);
            crewA.Work = "40h";
            // Resource ID 2 is Crane, whose Unique ID is 3, so the copy must match the logged
            // assignment to its resource by Unique ID.
            var crane = T("Strip out", recorded).Assignments.Add(ResourceID: 2);
            Raise("projectAssignmentNew", recorded, crane.UniqueID);
            Raise("projectBeforeAssignmentChange", crane, PjAssignmentField.pjAssignmentWork, "16h", false);
            crane.Work = "16h";
            var changes = Download(recorder);

            var copy = Open("Crew.xml");
            // A blank row at the foot of the copy's resource sheet, which MS Project gives as a null resource.
            ((System.Collections.IList)typeof(ProjectClass).GetField("ResourceList", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(copy)).Add(null);
            ImportAll(changes, copy);

            var assigned = copy.Tasks.Cast<Task>().SelectMany(t => t.Assignments.Cast<Assignment>()).Select(a => $"{a.Task.Name}:{a.Resource.Name}:{a.GetField(PjAssignmentField.pjAssignmentWork)}");
            // Both the work change and the added assignment arrive, and the null resource row does
            // not stop the import.
            Assert.Equal("Strip out:Crane:16 hrs|Frame walls:Crew A:40 hrs", string.Join("|", assigned));

            // Once Crew A is taken off Frame walls, the work change reports that its assignment is gone.
            T("Frame walls", copy).Assignments.Cast<Assignment>().Single().Delete();
            // Requiring the parent to be ChangedPrjAssignment picks the work edit on the existing
            // assignment, not a field change logged for Crane's added one.
            var work = changes.GetListOfAcceptableChanges().OfType<ChangedFieldValue<IEditablePrjAssignment>>().First(c => c.Parent is ChangedPrjAssignment);
            Assert.False(Resolve<ISSIChangeImporter>().AcceptChangedAssignmentField(work).Success);
        }

        [Fact]
        public void ResourceChangeOnAnExistingAssignment_RecordsTheFirstResourceAndReassignsTheCopy()
        {
            var recorded = CraneOnFrameWalls();
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            var asg = T("Frame walls", recorded).Assignments.Cast<Assignment>().Single();
            // An empty result means no message box appeared while the resource was changed first
            // by name and then by ID.
            Assert.Equal("", MessagesShown(() =>
            {
                Raise("projectBeforeAssignmentChange", asg, PjAssignmentField.pjAssignmentResourceName, "Crew A", false);
                asg.ResourceName = "Crew A";
                Raise("projectBeforeAssignmentChange", asg, PjAssignmentField.pjAssignmentResourceID, 1, false);
                asg.ResourceID = 1;
            }));
            var changes = Download(recorder);
            // Single shows that the two events yield one resource-name change, and its original
            // value is the resource that was first on the assignment.
            var name = changes.GetListOfAcceptableChanges().OfType<ChangedFieldValue<IEditablePrjAssignment>>().Single(c => c.WriteToField == (int)PjAssignmentField.pjAssignmentResourceName);
            Assert.Equal("Crane -> Crew A", name.OriginalValue + " -> " + name.CurrentValue);

            var copy = CraneOnFrameWalls();
            ImportAll(changes, copy);

            Assert.Equal("Crew A:32 hrs", T("Frame walls", copy).Assignments.Cast<Assignment>().Select(a => $"{a.Resource.Name}:{a.GetField(PjAssignmentField.pjAssignmentWork)}").Single());
            // The resource list is unchanged, so the copy was reassigned to the existing Crew A
            // rather than to a newly added resource.
            Assert.Equal("Crew A|Crane", string.Join("|", copy.Resources.Cast<Resource>().Select(r => r.Name)));
        }
    }
}
