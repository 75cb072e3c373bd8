using System;
using System.Runtime.CompilerServices;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using MSProject = Microsoft.Office.Interop.MSProject;
using Globalization = System.Globalization;
using CyraVik.Common.ProgressIndication;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using CyraVik.Common.Globalization;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using System.ComponentModel;
using CyraVik.WaitIndicator;
using TalteRo.ChangeTracking.Tasks;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Snapshots;
using Microsoft.Practices.ObjectBuilder2;
using System.Windows.Input;
using System.IO;
using System.Diagnostics;
using CyraVik.Common.EPPlusExcelUtilities;
using OfficeOpenXml;
using MSProjectUtilities.Fields;
using Prism.Ioc;
using MSProjectUtilities.ProjectServer;
using TalteRo.ChangeTracking.ExcelModels;
using CyraVik.Common.FileServices;
using TalteRo.ChangeTracking.Assignments;

namespace TalteRo.ChangeTracking
{
    /// <summary>
    /// Holds the changes recorded against one open schedule and reduces them, in place, to the net
    /// set that is exported as JSON or as an Excel workbook. Live objects from the application
    /// (Project, _prjApp) are marked with JsonIgnore, so a deserialized instance carries only the
    /// recorded data.
    /// </summary>
    public class RecordedChanges : TrackedChanges, IDisposable
    {
        #region Fields & Props

        private readonly IProgressKeeper _pk;
        private readonly IMSPFieldHelper _fieldHelper;
        private MSProject.Application _prjApp;
        private ChangeRecorderSettings _recorderSettings;

        [JsonIgnore]
        public MSProject.Project Project { get; private set; }
        [JsonIgnore]
        public bool AskToResumeChangeTracking { get; set; }
        [JsonIgnore]
        public bool ChangesNeedToBeDownloaded { get; set; }

        /// <summary>
        /// Counter used to number changes that are created during cleanup. Callers use "1 +
        /// CurrentChangeNumber++", so each new record gets the old value plus one and the counter
        /// moves up by one. Example: 40 gives the record 41 and leaves the counter at 41.
        /// </summary>
        [JsonIgnore]
        public int CurrentChangeNumber { get; set; }

        /// <summary>
        /// Added assignments will have to be assigned to tasks after this list is created or after task assignment model
        /// is created (WritePendingAssignmentAdditionsToChangeRecords() - main module method that deals with resources).
        /// </summary>
        [JsonIgnore]
        internal Dictionary<int, int> AddedAssignments { get; }

        #endregion Fields & Props

        #region Constructors

        /// <summary>
        /// Creates the recorded changes for a project.
        /// </summary>
        /// <param name="project"></param>
        public RecordedChanges(MSProject.Project project, IProgressKeeper pk, IMSPFieldHelper fieldHelper)
        {
            // Created before anything else so that GetHasTrackedChanges and
            // ReconcileAddedAssignments never see a null map.
            AddedAssignments = new Dictionary<int, int>();

            _pk = pk;
            _fieldHelper = fieldHelper;
            Project = project;

            _prjApp = project.GetApplication();

            ChangedProjectName = project.NameWithoutExtension();
            ChangeAuthor = (project.GetApplication()).UserName;

            ChangesNeedToBeDownloaded = false;
        }
        
        #endregion Constructors

        /// <summary>
        /// THe primary method that cleans up and computes actual changes.  This method should eliminate
        /// extraneous changes spread across different changes and opposing changes as well as update custom field
        /// and other items that may have been changed after the RecordedChanges object was relatively complete.  For
        /// example, if the user changes the value of a custom field after changes were tracked, the changes should
        /// reflect the recorded value of the custom field to the new value as a change (and not the original
        /// value of the field if it is the first change to the custom field.
        /// 
        /// This is done by walking through each change, checking to see if a previous change was made, and if it was the original value used
        /// for the tracking is kept or if the current value is different from the recorded value, then the recorded value is changed to the 
        /// current value.
        /// 
        /// Once this is all done, the calling method should write the cleaned up changes
        /// to the new Tasks_Deleted, Tasks_Added, Tasks_Changed_inserted_after_synctime object - updating pk (progress indicator)
        /// values as it goes.
        /// </summary>
        /// <param name="recorderSettings"></param>
        public void CleanChanges(ChangeRecorderSettings recorderSettings)
        {
            // The settings are stored before any cleanup step runs, because
            // ReconcileAddedAssignments and the task cleaners read them from the field.
            _recorderSettings = recorderSettings;

            // This has to run before the task cleaners. It can add entries to ChangedTasks, and
            // those entries then need the field, dependency and assignment cleanup below like any
            // other changed task.
            ReconcileAddedAssignments();

            _pk.Value = 0;
            // The progress maximum is taken before cleanup removes anything, so it is an upper
            // bound. The final assignment at the end fills the bar whatever number of steps
            // actually ran.
            _pk.Max = DeletedTasks.Count + AddedTasks.Count + ChangedTasks.Count;
            _pk.SetMessage($"Compiling recorded changes...");
            
            // Remove recorded deleted tasks that still exist in the project
            CleanDeletedTasks();

            // Remove recorded added tasks that have been deleted
            CleanAddedTasks();

            // Remove recorded changes that were equal to the recorded value
            // Remove changes that went from the recorded value back to the original value
            CleanChangedTasks();

            // Clean Snapshots
            CleanSnapshots();

            // Renumber all the changes to flatten out the renumbering from the cleaned up changes
            RenumberTrackedChanges();

            // Do final pk update
            _pk.Value = _pk.Max;
        }

        private void CleanSnapshots()
        {
            // Set baselines have no matching "cleared" list, so an empty opposite list is passed
            // in. For baselines only duplicate and overlap reduction applies.
            CleanSnapshots<TrackedSetBaselinePlan, TrackedSetInterimPlan>(SetBaselinePlans, new List<TrackedSetInterimPlan>());

            CleanSnapshots<TrackedSetInterimPlan, TrackedClearedInterimPlan>(SetInterimPlans, ClearedInterimPlans);
        }

        private void CleanSnapshots<T1, T2>(List<T1> setSnapshots, List<T2> clearedSnapshots)
            where T1 : ITrackedSnapshot
            where T2 : ITrackedSnapshot
        {
            // Each PjSaveBaselineTo target, such as a given baseline or interim slot, is
            // reconciled on its own. Snapshots only cancel or overlap within the same target.
            var saveBaselineFields = Enum.GetValues(typeof(MSProject.PjSaveBaselineTo));

            foreach (MSProject.PjSaveBaselineTo snapshotFields in saveBaselineFields)
            {
                var baselineSnapshots = setSnapshots
                    .Where(x => x.SnapshotFields == snapshotFields)
                    .ToList();

                var clearedSnapshotsForField = clearedSnapshots
                    .Where(x => x.SnapshotFields == snapshotFields)
                    .ToList();

                // remove top level set baseline snapshots when there are cleared baseline or interim plan snapshots with the same or higher change number
                ReconcileSnapshotsToOpposites<T1,T2>(setSnapshots, baselineSnapshots, clearedSnapshotsForField);

                // refresh baselineSnapshots since collection was probably modified in ReconcileSnapshots()
                baselineSnapshots = setSnapshots
                    .Where(x => x.SnapshotFields == snapshotFields)
                    .ToList();

                // remove top level cleared snapshots when there are set baseline snapshots with the same or higher change nubmer
                ReconcileSnapshotsToOpposites(clearedSnapshots, clearedSnapshotsForField, baselineSnapshots);

                // refresh cleardSnapshotsForField since collection was probably modified above
                clearedSnapshotsForField = clearedSnapshots
                    .Where(x => x.SnapshotFields == snapshotFields)
                    .ToList();

                // Remove duplicated and remove lists that are snapshotting all fields if individual fields are snapshotted
                // Do for set and cleared baseline and interim plans individually
                ReconcileSameTypeSnapshots(setSnapshots, baselineSnapshots);

                // Empty lists are skipped at the start, so a target with no snapshots of a kind
                // costs nothing here.
                ReconcileSameTypeSnapshots(clearedSnapshots, clearedSnapshotsForField);
            }

            // Overlap removal can leave field-level snapshots with no IDs. These are dropped.
            // Snapshots of type All are kept even when the ID set is empty, because they stand for
            // every task.
            RemoveEmptySnapshots(setSnapshots);

            RemoveEmptySnapshots(clearedSnapshots);
        }

        private void RemoveEmptySnapshots<T1>(List<T1> snapshots) where T1 : ITrackedSnapshot
        {
            var snapShotCollectionsToRemove = snapshots
                .Where(x => x.ForType == MSProjectUtilities.MSPSelectionOption.SelectedTasks && x.TrackingUniqueIDsSnapshotted.Count == 0)
                .ToList();

            foreach (var coll in snapShotCollectionsToRemove)
            {
                snapshots.Remove(coll);
            }
        }

        /// <summary>
        /// Reduces snapshots of one kind for a single target. Any snapshot older than the newest
        /// "select all" snapshot is removed. Among the rest, each ID is kept only in the newest
        /// snapshot that contains it.
        /// </summary>
        private void ReconcileSameTypeSnapshots<T1>(List<T1> topLevelSnapshots, List<T1> fieldSnapshots)
            where T1 : ITrackedSnapshot
        {
            if (fieldSnapshots == null || fieldSnapshots.Count == 0)
            {
                return;
            }

            // Every entry in fieldSnapshots was filtered to one SnapshotFields value by the
            // caller, so the first entry gives the target.
            var snapshotFields = fieldSnapshots.First().SnapshotFields;

            // remove duplicated IDs and remove entire snapshot lists if that list's duplicate ID occurs in a list with a higher set number
            // -- this is possible with combination set baseline / interim plans operations

            // Remove field or all snapshot lists that occur before a full select all snapshot with a higher change number
            var maxSelectAllChangeNumber = fieldSnapshots
                .Where(x => x.ForType == MSProjectUtilities.MSPSelectionOption.AllTasks)
                .Select(x => x.ChangeNumber)
                .DefaultIfEmpty(0)
                .Max();

            // A result of 0 means there is no "all" snapshot. This relies on change numbers
            // starting above 0.
            if (maxSelectAllChangeNumber > 0)
            {
                foreach (var snapshot in fieldSnapshots)
                {
                    // The comparison is strict, so the newest "all" snapshot itself stays, along
                    // with any snapshot that has the same or a later change number.
                    if (snapshot.ChangeNumber < maxSelectAllChangeNumber)
                    {
                        topLevelSnapshots.Remove(snapshot);
                    }
                }
            }

            // The list is re-read from the top-level collection so that snapshots removed just
            // above are not processed again.
            fieldSnapshots = topLevelSnapshots
                .Where(x => x.SnapshotFields == snapshotFields)
                .ToList();

            // Remove trackingUniqueIds in snapshot lists from the oldest (lowest change number) upwards if the lower change number lists
            // also contain trackingUniqueIds in higher change number lists - remove the overlaps in the lower change number lists.
            if (fieldSnapshots.Count > 1)
            {
                // The loop walks from the last entry down and strips that entry's IDs from every
                // earlier entry. Example: if lists 1, 2 and 3 all hold ID X, X is removed from 1
                // and 2 and kept only in 3. This depends on the list order following change
                // numbers, which comes from insertion order.
                for (int i = fieldSnapshots.Count - 1; i >= 0; i--)
                {
                    var currentIds = fieldSnapshots[i].TrackingUniqueIDsSnapshotted;

                    for (int j = 0; j < i; j++)
                    {
                        fieldSnapshots[j].TrackingUniqueIDsSnapshotted.RemoveWhere(id => currentIds.Contains(id));
                    }
                }
            }
        }

        /// <summary>
        /// Removes a primary snapshot completely when an opposite "all" snapshot comes after it.
        /// Otherwise it strips from the primary snapshot every ID that a later field-level opposite
        /// snapshot covers. Opposites with an equal or lower change number have no effect.
        /// </summary>
        private static void ReconcileSnapshotsToOpposites<T1, T2>(
            List<T1> topLevelSnapshots, 
            List<T1> primaryFieldSnapshots,
            List<T2> oppositeFieldSnapshots)
            where T1: ITrackedSnapshot
            where T2: ITrackedSnapshot
        {
            foreach (var fieldSnapshot in primaryFieldSnapshots)
            {
                // This is a deferred query. It is evaluated twice below against the current
                // fieldSnapshot, which is safe because the comparison reads the loop variable of
                // the current iteration.
                var oppositeSnapshotsGreaterThanSnapshotChangeNumber = oppositeFieldSnapshots
                    .Where(x => x.ChangeNumber > fieldSnapshot.ChangeNumber);

                // If there are opposite field snapshot operations after the "Select All" case, then the baselines are not shown
                // in the change file -- the opposite snapshot operation (cleared or set) will override the current top level set snapshot.  
                if (oppositeSnapshotsGreaterThanSnapshotChangeNumber.Any(x => x.ForType == MSProjectUtilities.MSPSelectionOption.AllTasks))
                {
                    // Removal happens on the top-level list, not on primaryFieldSnapshots, which
                    // is the list being iterated. That avoids changing the collection during the
                    // foreach.
                    topLevelSnapshots.Remove(fieldSnapshot);
                    continue;
                }

                // Remove impacted snapshotted ids if changed or deleted tasks were created or inserted after the cleared interim plans
                // Added tasks are not cleared by the clear interim plans action
                // Remove changed tasks (tasks not added) or deleted tasks that: 1) are in the cleared interim plans snapshot and with a higher change number 
                //                                                                  AND                         2) are in the set baseline snapshot with a lower change number
                // -- Changed tasks are modifications of existing tasks (non added tasks)

                // Get the opposite snapshots with a higher change number that are to individual fields
                var oppositeFieldsSnapshots = oppositeSnapshotsGreaterThanSnapshotChangeNumber
                   .Where(x => x.ForType == MSProjectUtilities.MSPSelectionOption.SelectedTasks)
                   .ToList();

                // Get all tracking unique IDs snapshotted in the cleared snapshots to remove from set baseline snapshots -- cleared snapshots can only
                // be field snapshots - page 46 of MS Project 2007 VBA Reference.pdf states TrackingMethod Constants:  pjClearNoIntermediate Not applicable when snapshotting all fields, in which case this is ignored.
                HashSet<string> trackingUIDsInCleared = new HashSet<string>();

                oppositeFieldsSnapshots.ForEach(x => x.TrackingUniqueIDsSnapshotted.ForEach(y => trackingUIDsInCleared.Add(y)));

                fieldSnapshot.TrackingUniqueIDsSnapshotted
                    .RemoveWhere(x => trackingUIDsInCleared.Contains(x));
            }
        }

        /// <summary>
        /// A task listed as deleted but still found by unique ID was not really removed, or was put
        /// back, so the record is dropped.
        /// </summary>
        private void CleanDeletedTasks()
        {
            var uidsToRemove = new List<string>();

            foreach (var kvp in DeletedTasks)
            {
                // Remove deleted tasks if the task still exists
                try
                {
                    // The lookup throws when the unique ID no longer exists. The exception is what
                    // marks the task as really deleted, so the record is kept in that case.
                    var t = Project.Tasks.UniqueID[int.Parse(kvp.Key)];

                    uidsToRemove.Add(kvp.Key);
                }
                catch (Exception) { }
            }

            uidsToRemove.ForEach(k => DeletedTasks.Remove(k));
        }

        /// <summary>
        /// Brings each surviving added task up to date with the project: its position relative to
        /// the task above, its field values, its links and its assignments.
        /// </summary>
        private void CleanAddedTasks()
        {
            // Added tasks that are gone are removed first. Every later step looks the task up by
            // unique ID and would fail on a missing task.
            CheckAndRemoveAddedTasksThatWereDeleted();

            foreach (var addedTask in AddedTasks.Values)
            {
                CleanAboveTaskInfo(_recorderSettings.TrackingUniqueIDField, addedTask);

                CleanTrackedFields(addedTask);

                // Tasks added through paste operations do not have their dependencies marked as changed.  So, the added dependencies need to be
                // checked to both see if the set of dependencies relative to the task is changed (as opposed to a series of deletions and additions
                // of individual dependencies) and for custom fields.  Any new dependencies will show up as a set of deletions and additions that
                // may or may not pass (depending on whether the add operation through a paste actually added the same dependency from another task.
                if (addedTask.AddedFromPaste)
                {
                    // Predecessors changed
                    CleanTrackedDependencies(addedTask, addedTask.ChangedPredecessors, MSPDependencyDirection.Predecessor);
                    // The same neighbour appearing as both added and deleted cancels out. This
                    // runs before CleanTrackedDependencies so that a cancelled pair is never
                    // compared with the project.
                    RemoveRedundantDependencies(addedTask.AddedPredecessors, addedTask.DeletedPredecessors);
                    CleanTrackedDependencies(addedTask, addedTask.AddedPredecessors, MSPDependencyDirection.Predecessor);
                    CleanTrackedDependencies(addedTask, addedTask.DeletedPredecessors, MSPDependencyDirection.Predecessor);

                    // Successors changed
                    CleanTrackedDependencies(addedTask, addedTask.ChangedSuccessors, MSPDependencyDirection.Successor);
                    RemoveRedundantDependencies(addedTask.AddedSuccessors, addedTask.DeletedSuccessors);
                    CleanTrackedDependencies(addedTask, addedTask.AddedSuccessors, MSPDependencyDirection.Successor);
                    CleanTrackedDependencies(addedTask, addedTask.DeletedSuccessors, MSPDependencyDirection.Successor);

                    CheckChangedDependenciesForDifferences(addedTask.ChangedPredecessors);
                    CheckChangedDependenciesForDifferences(addedTask.ChangedSuccessors);
                }
                else
                {
                    // remove any extraneous information from the added task change record
                    addedTask.DeletedPredecessors.Clear();
                    // An added task that was not pasted is reported only through its own
                    // additions. Deleted or changed links and assignments on a brand-new task are
                    // noise from the way it was built.
                    addedTask.DeletedSuccessors.Clear();
                    addedTask.DeletedAssignments.Clear();
                    addedTask.ChangedPredecessors.Clear();
                    addedTask.ChangedSuccessors.Clear();
                    addedTask.ChangedAssignments.Clear();
                    CleanTrackedDependencies(addedTask, addedTask.AddedPredecessors, MSPDependencyDirection.Predecessor);
                    CleanTrackedDependencies(addedTask, addedTask.AddedSuccessors, MSPDependencyDirection.Successor);
                }

                CleanTrackedAssignments(addedTask);

                _pk.IncrementProgressValue(1, "");
            }
        }

        /// <summary>
        /// Changed tasks that no longer exist are turned into deletions, if the settings allow it.
        /// The rest are reconciled with the project, and any that end up with no remaining
        /// differences are dropped.
        /// </summary>
        private void CleanChangedTasks()
        {
            // if task still exists in the current project, then check if it has any actual changed dependencies or fields.
            // if the task no longer exits in the current project, it must have been deleted after tracking stopped, so either 
            //  you need to track the deleted task or remove all the changes and appropriate unique IDs from the dependencies if
            //  the changed task was specifically added and then deleted after tracking stopped.  For now, will just track them
            //  as deletions so that they can be tracked in the deletions in case the user wants to deal with it.

            var uidsToRemove = new List<string>();

            foreach (var kvp in ChangedTasks)
            {
                // Remove changed tasks if the task does not exist anymore
                try
                {
                    // The lookup throws when the unique ID no longer exists. That exception is how
                    // a vanished task is detected.
                    var t = Project.Tasks.UniqueID[int.Parse(kvp.Key)];
                }
                catch (Exception)
                {
                    uidsToRemove.Add(kvp.Key);
                }
            }

            foreach (var kvp in uidsToRemove)
            {
                if (_recorderSettings.RecordDeletedTasks && !DeletedTasks.ContainsKey(kvp))
                {
                    // The deletion gets a new change number, so it sorts after the changes that
                    // were recorded for the task.
                    var deletedTask = new DeletedPrjTask(int.Parse(kvp), ChangedTasks[kvp].TrackingUniqueID) { ChangeNumber = 1 + CurrentChangeNumber++ };
                    DeletedTasks.Add(kvp, deletedTask);
                }

                // The changed record is removed whether or not a deletion was recorded, so a
                // vanished task never appears as changed.
                ChangedTasks.Remove(kvp);
            }

            // By this point only tasks that still exist remain, so every Project.Tasks lookup
            // inside this loop finds its task.
            foreach (ChangedPrjTask task in ChangedTasks.Values)
            {
                CleanTrackedFields(task);

                // Check dependencies
                //  pred changedCollection
                //  succ changedCollection
                //  pred deletedCollection
                //  succ deletedCollection
                //  pred addedCollection
                //  succ addedCollection
                CleanTrackedDependencies(task, task.ChangedPredecessors, MSPDependencyDirection.Predecessor);
                // Add/delete pairs for the same neighbour are cancelled before either list is
                // checked against the project, in the same order as for pasted added tasks.
                RemoveRedundantDependencies(task.AddedPredecessors, task.DeletedPredecessors);
                CleanTrackedDependencies(task, task.AddedPredecessors, MSPDependencyDirection.Predecessor);
                CleanTrackedDependencies(task, task.DeletedPredecessors, MSPDependencyDirection.Predecessor);
                CleanTrackedDependencies(task, task.ChangedSuccessors, MSPDependencyDirection.Successor);
                RemoveRedundantDependencies(task.AddedSuccessors, task.DeletedSuccessors);
                CleanTrackedDependencies(task, task.AddedSuccessors, MSPDependencyDirection.Successor);
                CleanTrackedDependencies(task, task.DeletedSuccessors, MSPDependencyDirection.Successor);

                CheckChangedDependenciesForDifferences(task.ChangedPredecessors);
                CheckChangedDependenciesForDifferences(task.ChangedSuccessors);

                // Assignments
                CleanTrackedAssignments(task);

                _pk.IncrementProgressValue(1, "");
            }

            uidsToRemove.Clear();

            // Emptiness is judged only after all field, dependency and assignment cleanup, because
            // any of those steps can remove the last difference.
            foreach (ChangedPrjTask task in ChangedTasks.Values)
            {
                if (!task.HasAnyDifferences)
                {
                    uidsToRemove.Add(task.NativeUniqueID.ToString());
                }
            }

            uidsToRemove.ForEach(k => ChangedTasks.Remove(k));
        }

        /// <summary>
        /// Added tasks that are gone from the project leave no trace. Any deletion record for them,
        /// links from changed tasks and IDs in snapshots are all removed along with the added
        /// record.
        /// </summary>
        private void CheckAndRemoveAddedTasksThatWereDeleted()
        {
            var removeAddedUIDs = new List<string>();

            foreach (var addedTask in AddedTasks.Values)
            {
                var uid = addedTask.NativeUniqueID.ToString();

                // remove the added task if it's been deleted
                try
                {
                    // The lookup throws when the unique ID no longer exists, and that failure is
                    // what triggers the removal below.
                    var t = Project.Tasks.UniqueID[int.Parse(uid)];
                }
                catch (Exception)
                {
                    // remove the added task from the deleted tasks collection if it wasn't added
                    if (DeletedTasks.ContainsKey(uid))
                    {
                        DeletedTasks.Remove(uid);
                    }

                    RemoveDeletedAddedTaskFromChangedTaskDependencies(uid);

                    RemoveDeletedAddedTasksFromSnapshots(addedTask.TrackingUniqueID);

                    removeAddedUIDs.Add(uid);
                }
            }

            // Removal is deferred until after the loop so that AddedTasks is not changed while it
            // is being enumerated.
            removeAddedUIDs.ForEach(k => AddedTasks.Remove(k));
        }

        /// <summary>
        /// Dependency dictionaries are keyed by the other task's native unique ID as a string, so a
        /// key lookup finds every link to the removed task.
        /// </summary>
        private void RemoveDeletedAddedTaskFromChangedTaskDependencies(string nativeUniqueID)
        {
            foreach (var changedTask in ChangedTasks.Values)
            {
                // Remove added dependencies
                if (changedTask.AddedPredecessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.AddedPredecessors.Remove(nativeUniqueID);
                }

                if (changedTask.AddedSuccessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.AddedSuccessors.Remove(nativeUniqueID);
                }

                // Remove changed dependencies
                if (changedTask.ChangedPredecessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.ChangedPredecessors.Remove(nativeUniqueID);
                }

                if (changedTask.ChangedSuccessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.ChangedSuccessors.Remove(nativeUniqueID);
                }

                // Remove deleted dependencies
                if (changedTask.DeletedPredecessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.DeletedPredecessors.Remove(nativeUniqueID);
                }

                if (changedTask.DeletedSuccessors.ContainsKey(nativeUniqueID))
                {
                    changedTask.DeletedSuccessors.Remove(nativeUniqueID);
                }
            }
        }

        private void RemoveDeletedAddedTasksFromSnapshots(string addedTaskTrackingUniqueID)
        {
            foreach (var snapshot in TrackedSnapshots)
            {
                if (snapshot.TrackingUniqueIDsSnapshotted.Contains(addedTaskTrackingUniqueID))
                {
                    snapshot.TrackingUniqueIDsSnapshotted.Remove(addedTaskTrackingUniqueID);
                }
            }
        }

        private void CleanAddedTaskChangedFields(AddedPrjTask addedTask, IEnumerable<MSProject.PjField> fields)
        {
            var t = Project.Tasks.UniqueID[addedTask.NativeUniqueID];

            var changedFieldConstants = new HashSet<int>(addedTask.ChangedFieldValues.Keys);
            
            foreach (int constant in addedTask.ChangedFieldValues.Keys)
            {
                var f = (MSProject.PjField)constant;
                CheckFieldForChanges(f, addedTask, t, changedFieldConstants);
            }
        }

        /// <summary>
        /// Records a field of an added task when its value differs from the field default. Fields
        /// already recorded, fields with a formula and a milestone flag on a zero-duration task are
        /// skipped.
        /// </summary>
        private void CheckFieldForChanges(MSProject.PjField field, AddedPrjTask addedTask, MSProject.Task t, HashSet<int> changedFieldConstants)
        {
            // Check for a CustomFieldGetFormula because there are a bunch of fake custom fields that aren't being caught.
            if (changedFieldConstants.Contains((int)field)) { return; }

            var formulaString = string.Empty;

            try
            {
                // CustomFieldGetFormula throws for fields that are not custom fields. The empty
                // result then lets the field go on to the default-value check.
                formulaString = Project.GetApplication().CustomFieldGetFormula((MSProject.PjCustomField)field);
            }
            catch (Exception) {}

            // Formula-driven values are computed by the application, so they are not reported as
            // user changes.
            if (!string.IsNullOrWhiteSpace(formulaString)) { return; }

            var defaultValue = MSPFieldHelper.DefaultValue(field, Project);
            var currentValue = t.GetField(field);

            if (currentValue == defaultValue) { return; }

            bool itIsADifferentAddedTask = true;

            // A zero-duration task is shown as a milestone by default, so its milestone flag is
            // not treated as a change.
            if (field == MSProject.PjField.pjTaskMilestone && t.Duration == 0)
            {
                itIsADifferentAddedTask = false;
            }

            if (itIsADifferentAddedTask)
            {
                var cfv = ChangedFieldValue<IEditablePrjTask>.Create((int)field, addedTask, defaultValue, currentValue);
                cfv.ChangeNumber = addedTask.ChangeNumber;
                addedTask.ChangedFieldValues.Add((int)field, cfv);
            }
        }

        /// <summary>
        /// Adds a link to the added task's Added* collection when it exists in the project and is
        /// not yet tracked, either on this task or as the reverse link on another tracked task.
        /// </summary>
        private void CheckAddedTaskDependencies(AddedPrjTask addedTask, MSPDependencyDirection depDir, MSProject.PjField trackingUIDField)
        {
            var t = Project.Tasks.UniqueID[addedTask.NativeUniqueID];

            var addedUIDsForTask = new HashSet<string>();

            MSProject.TaskDependency[] depsForTask;
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                depsForTask = t.PredecessorDependencies();
                addedUIDsForTask = new HashSet<string>(addedTask.AddedPredecessors.Keys);
            }
            else
            {
                depsForTask = t.SuccessorDependencies();
                addedUIDsForTask = new HashSet<string>(addedTask.AddedSuccessors.Keys);
            }

            var taskCollection = new List<IEditablePrjTask>();

            foreach (var addedPrjTask in AddedTasks.Values) { taskCollection.Add(addedPrjTask); }
            foreach (var changedPrjTask in ChangedTasks.Values) { taskCollection.Add(changedPrjTask); }
            // The task under check is left out so that its own added links do not count as
            // "already tracked elsewhere".
            taskCollection.Remove(addedTask);

            foreach (var dep in depsForTask)
            {
                var depIsNew = true;
                var uid = 0;

                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    // The dictionary key is the neighbour's unique ID as a string. That neighbour
                    // is the From task for a predecessor and the To task for a successor.
                    depIsNew = !addedUIDsForTask.Contains(dep.From.UniqueID.ToString());
                    uid = dep.From.UniqueID;
                }
                else
                {
                    depIsNew = !addedUIDsForTask.Contains(dep.To.UniqueID.ToString());
                    uid = dep.To.UniqueID;
                }

                // verify it's not being tracked already through another added task (linked added tasks are not smart)
                foreach (var taskToCheck in taskCollection)
                {
                    var collToCheck = new Dictionary<string, AddedPrjDependency>();
                    // A predecessor link of this task is stored as a successor on the other task,
                    // and the reverse, so the opposite collection is searched.
                    if (depDir == MSPDependencyDirection.Predecessor) { collToCheck = taskToCheck.AddedSuccessors; }
                    else { collToCheck = taskToCheck.AddedPredecessors; }

                    // A match on this task's own unique ID in any other task's opposite collection
                    // marks the link as already tracked. Which neighbour holds it does not matter.
                    if (collToCheck.ContainsKey(addedTask.NativeUniqueID.ToString()))
                    {
                        depIsNew = false;
                        break;
                    }
                }

                if (depIsNew)
                {
                    var dependencyInfo = new DependencyInfo()
                    {
                        UID = uid,
                        LagString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(dep.Lag, dep.LagType, Project),
                        Type = dep.Type
                    };

                    var addedDep = AddedPrjDependency.FromDependencyInfo(dependencyInfo, Project, trackingUIDField, addedTask, depDir);
                    var addedUID = addedDep.NativeUniqueID.ToString();

                    // When the neighbour is itself an added task, the link takes that task's
                    // tracked IDs, so both ends refer to the same added records.
                    if (AddedTasks.ContainsKey(addedUID))
                    {
                        var addedTo = AddedTasks[addedUID];
                        addedDep.UpdateUniqueIDs(addedTo.NativeUniqueID, addedTo.TrackingUniqueID);
                    }

                    // The link shares the change number of the task that was added, so it is not
                    // reported as a separate later change.
                    addedDep.ChangeNumber = addedTask.ChangeNumber;

                    if (depDir == MSPDependencyDirection.Predecessor)
                    {
                        addedTask.AddedPredecessors.Add(addedUID, addedDep);
                    }
                    else
                    {
                        addedTask.AddedSuccessors.Add(addedUID, addedDep);
                    }
                }
            }
        }

        /// <summary>
        /// Records which task sits directly above the added task and how far it is indented
        /// relative to that task. The import side can use this to place the task.
        /// </summary>
        private void CleanAboveTaskInfo(MSProject.PjField trackingUIDField, AddedPrjTask trackedAddedTask)
        {
            var t = Project.Tasks.UniqueID[trackedAddedTask.NativeUniqueID];
            
            // The task above is found by row ID, not by unique ID. For the first row, ID - 1 is 0
            // and the lookup can throw, in which case nothing is recorded.
            var previousTaskID = t.ID - 1;
            MSProject.Task prevTask = null;

            try
            {
                prevTask = Project.Tasks[previousTaskID];
                var previousUID = prevTask.UniqueID.ToString();

                if (AddedTasks.ContainsKey(previousUID))
                {
                    // An added neighbour has no tracking value in the project yet, so its recorded
                    // tracking ID is used in place of the field.
                    trackedAddedTask.AboveTrackingUniqueID = AddedTasks[previousUID].TrackingUniqueID;
                }
                else
                {
                    trackedAddedTask.AboveTrackingUniqueID = prevTask.GetField(trackingUIDField);
                }

                var prevOS = prevTask.OutlineLevel;
                var currentOS = t.OutlineLevel;

                // A positive value means the added task is indented below the task above. Example:
                // levels 3 and 2 give 1.
                trackedAddedTask.OutlineLevelRelativeToAboveTask = (short)(currentOS - prevOS);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// If an assigment was added through a work change, then an actual assignment will not exist on the task when the
        /// recorded changes are compared to actual changes in the project.  So, if a recorded assigment has to be associated
        /// with the correct earned value type
        /// </summary>
        private void ReconcileAddedAssignments()
        {
            // Assignments that are picked up from AddedAssignments are turned into
            // AddedPrjAssignment records on their task. The task is created as a changed task when
            // it is not tracked yet.
            if (!_recorderSettings.RecordAddedAssignments || AddedAssignments.Count == 0) { return; }

            var curResources = Project.Resources.ToArray();

            foreach (var kvp in AddedAssignments)
            {
                MSProject.Assignment curA = null;

                foreach (var resource in curResources)
                {
                    // Resource.Assignments throws COMException for a unique ID the resource does
                    // not hold. Each resource is tried in turn until one returns the assignment.
                    try { curA = resource.Assignments[kvp.Key]; }
                    catch (System.Runtime.InteropServices.COMException) { /*assignment doesn't exit for the resource*/ }

                    if (curA != null) { break; }
                }


                // An assignment that no resource holds has been removed, so no record is created
                // for it.
                if (curA == null) { continue; }

                var taskUID = curA.Task.UniqueID;
                var uid = taskUID.ToString();

                IEditablePrjTask editableTask = null;

                if (AddedTasks.ContainsKey(uid))
                {
                    editableTask = AddedTasks[uid];
                }
                else if (ChangedTasks.ContainsKey(uid))
                {
                    editableTask = ChangedTasks[uid];
                }
                else
                {
                    // A task that owns a recorded assignment but has no change record yet gets
                    // one, so the assignment has a parent task in the output.
                    var migratedTask = TrackedPrjTask.FromTask(curA.Task, _recorderSettings.TrackingUniqueIDField, TrackedChangeType.Changed) as ChangedPrjTask;
                    ChangedTasks.Add(migratedTask.NativeUniqueID.ToString(), migratedTask);
                    editableTask = migratedTask;
                }

                if (editableTask != null)
                {
                    if (!editableTask.AddedAssignments.ContainsKey(kvp.Key))
                    {
                        var added = AddedPrjAssignment.FromAssignment(curA, editableTask, _recorderSettings.ResourceTrackingUniqueIDField);
                        added.ChangeNumber = kvp.Value;

                        var field = MSProject.PjAssignmentField.pjAssignmentWork;
                        string currentValue = string.Empty;
                        string recordedValue = string.Empty;

                        var resourceType = curA.ResourceType;

                        // Work is shown as a duration for work resources, as a rounded number for
                        // material resources and as a currency amount for cost resources, because
                        // only the matching field is meaningful for each type.
                        if (resourceType == MSProject.PjResourceTypes.pjResourceTypeWork)
                        {
                            currentValue = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, MSProject.PjFormatUnit.pjHours, Project);
                            recordedValue = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)curA.Work, MSProject.PjFormatUnit.pjHours, Project);
                        }
                        else if ((resourceType == MSProject.PjResourceTypes.pjResourceTypeMaterial))
                        {
                            // Material work is in units, not minutes, so it is rounded to 2 places
                            // and not converted to a duration.
                            currentValue = 0.ToString();
                            recordedValue = Math.Round(curA.Work, 2).ToString();
                        }
                        else
                        {
                            field = MSProject.PjAssignmentField.pjAssignmentCost;
                            currentValue = 0.ToString("C", Globalization.CultureInfo.CurrentCulture);
                            recordedValue = curA.Cost.ToString("C", Globalization.CultureInfo.CurrentCulture);
                        }

                        if (!string.Equals(currentValue, recordedValue, StringComparison.Ordinal))
                        {
                            var cfv = ChangedFieldValue<IEditablePrjAssignment>.Create((int)field, added, currentValue, recordedValue);
                            // The value change is numbered one after the assignment's own
                            // addition, so it sorts after the addition.
                            cfv.ChangeNumber = added.ChangeNumber + 1;
                            added.ChangedFieldValues.Add((int)field, cfv);
                        }

                        editableTask.AddedAssignments.Add(added.NativeUniqueID, added);
                    }
                }
            }

            // The map is cleared so that a second CleanChanges call does not add the same
            // assignments again.
            AddedAssignments.Clear();
        }

        /// <summary>
        /// Reconciles the task's deleted, changed and added assignments with the assignments it has
        /// now. The order is deleted, then changed, then added, because the changed pass can add
        /// deletion records that the deleted pass must not see.
        /// </summary>
        private void CleanTrackedAssignments(IEditablePrjTask editableTask)
        {
            var t = Project.Tasks.UniqueID[editableTask.NativeUniqueID];

            if (t == null) { return; }

            var currentAssignmentsDictionary = new Dictionary<int, MSProject.Assignment>();

            foreach (var assignment in t.Assignments.ToArray())
            {
                // A duplicate unique ID would throw here. Unique IDs on one task are expected to
                // be distinct.
                currentAssignmentsDictionary.Add(assignment.UniqueID, assignment);
            }

            var uidsToRemove = new List<int>();

            // Don't need to report on deleted assignment that were added only to be removed.
            foreach (var deleted in editableTask.DeletedAssignments.Values)
            {
                if (currentAssignmentsDictionary.ContainsKey(deleted.NativeUniqueID))
                {
                    // An assignment that still exists was not really deleted, and one that was
                    // added and then deleted nets to nothing.
                    uidsToRemove.Add(deleted.NativeUniqueID);
                }
                else if (editableTask.AddedAssignments.ContainsKey(deleted.NativeUniqueID))
                {
                    uidsToRemove.Add(deleted.NativeUniqueID);
                }
            }
            uidsToRemove.ForEach(k => editableTask.DeletedAssignments.Remove(k));

            uidsToRemove.Clear();

            // Don't need to report on changed assignments that were added only to be removed
            // Keep deleted assignment for changed assignments that don't exist anymore
            foreach (var changed in editableTask.ChangedAssignments.Values)
            {
                MSProject.Assignment trackedChangedAssignment;
                if (currentAssignmentsDictionary.TryGetValue(changed.NativeUniqueID, out trackedChangedAssignment))
                {
                    // recheck the changed field values -- just in case they were reset after changes were recorded
                    CheckAssignmentRecordedValuesToCurrent(changed, trackedChangedAssignment);
                    if (changed.ChangedFieldValues.Count == 0)
                    {
                        uidsToRemove.Add(changed.NativeUniqueID);
                    }
                }
                else
                {
                    // The assignment is gone. If it was recorded as changed, it is reported as
                    // deleted instead of changed.
                    uidsToRemove.Add(changed.NativeUniqueID);

                    // log that the assignment has been deleted -- if a changed assignment can't
                    // be found in the list of current assignment, it's been deleted
                    if (_recorderSettings.RecordDeletedAssignments && !editableTask.DeletedAssignments.ContainsKey(changed.NativeUniqueID))
                    {
                        var deleted = DeletedPrjAssignment.FromTrackedAssignment(changed);
                        deleted.ChangeNumber = 1 + CurrentChangeNumber++;
                        editableTask.DeletedAssignments.Add(changed.NativeUniqueID, deleted);
                    }
                }
            }
            uidsToRemove.ForEach(k => editableTask.ChangedAssignments.Remove(k));

            uidsToRemove.Clear();

            // Keep changed assigments that don't match current changed values - page 49 of MS Project 2007 VBA Reference.pdf
            // Remove added assignments that don't exist anymore - page 44 of MS Project 2007 VBA Reference.pdf
            foreach (var added in editableTask.AddedAssignments.Values)
            {
                MSProject.Assignment trackedChangedAssignment;
                if (currentAssignmentsDictionary.TryGetValue(added.NativeUniqueID, out trackedChangedAssignment))
                {
                    // recheck the changed field values -- just in case they were reset after changes were recorded
                    CheckAssignmentRecordedValuesToCurrent(added, trackedChangedAssignment);
                }
                else
                {
                    uidsToRemove.Add(added.NativeUniqueID);
                }
            }
            uidsToRemove.ForEach(k => editableTask.AddedAssignments.Remove(k));
        }

        /// <summary>
        /// Refreshes each recorded field value from the assignment and drops fields whose current
        /// value now matches the original one.
        /// </summary>
        private void CheckAssignmentRecordedValuesToCurrent(IEditablePrjAssignment a, MSProject.Assignment curA)
        {
            var uidsToRemove = new List<int>();
            foreach (var kvp in a.ChangedFieldValues)
            {
                // These two field constants are dropped from added assignments because they cannot
                // be edited.
                if (a.ChangeType == TrackedChangeType.Added && (kvp.Key == 255852550 || kvp.Key == 255852548))
                {
                    // for some reason, if assignments are added as a result of a work change, MSP Native Unique ID and
                    // Resource ID are marked as changed.  However, these can't be changed and just need to be removed.
                    uidsToRemove.Add(kvp.Key);
                }
                else
                {
                    var curValue = curA.GetField((MSProject.PjAssignmentField)kvp.Key);
                    // Equals is used here because GetField returns a string and the comparison has
                    // to be by value.
                    if (!curValue.Equals(kvp.Value.CurrentValue))
                    {
                        kvp.Value.CurrentValue = curValue;
                    }

                    if (!kvp.Value.IsDifferent)
                    {
                        uidsToRemove.Add(kvp.Key);
                    }
                }
            }
            uidsToRemove.ForEach(f => a.ChangedFieldValues.Remove(f));

            // Check if a resource reassignment occurred of the added task.  Changed and deleted assignments can't be fixed
            // because Msp changes the native unique ID of the assignment when the resource is changed.
            if (a.ChangeType == TrackedChangeType.Added)
            {
                // The resource can be changed only on added assignments, because changing the
                // resource of a changed or deleted assignment gives it a new native unique ID.
                if (a.ResourceNativeUniqueID != curA.ResourceUniqueID)
                {
                    a.ChangeResourceInfo(curA.Resource, _recorderSettings.ResourceTrackingUniqueIDField);
                }
            }
        }

        /// <summary>
        /// A neighbour that appears in both the added and the deleted links of the same task
        /// cancels out. Both entries are removed, with no check of link type or lag.
        /// </summary>
        private void RemoveRedundantDependencies(IDictionary<string, AddedPrjDependency> added, IDictionary<string, DeletedPrjDependency> deleted)
        {
            var uidsInBoth = added.Keys.Intersect(deleted.Keys).ToList();

            foreach (var uidInBoth in uidsInBoth)
            {
                var a = added[uidInBoth];
                var d = deleted[uidInBoth];

                if (added.ContainsKey(uidInBoth)) { added.Remove(uidInBoth); }
                if (deleted.ContainsKey(uidInBoth)) { deleted.Remove(uidInBoth); }
            }
        }

        /// <summary>
        /// Remove changed dependencies if they are not different after cleaning up the recorded changes
        /// </summary>
        /// <param name="changedDeps"></param>
        private void CheckChangedDependenciesForDifferences(IDictionary<string, ChangedPrjDependency> changedDeps)
        {
            if (changedDeps.Count == 0) { return; }
            
            var removeUids = new List<string>();

            foreach (var dep in changedDeps.Values)
            {
                if (!dep.IsDifferentFromOriginalValues)
                {
                    removeUids.Add(dep.NativeUniqueID.ToString());
                }
            }

            removeUids.ForEach(k => changedDeps.Remove(k));
        }

        /// <summary>
        /// Clean the deleted dependency dictionaries by removing dependencies that were on tasks that were added and then deleted.
        /// </summary>
        private void CleanTrackedDependencies<T>(IEditablePrjTask trackedTask, IDictionary<string, T> trackedDepCollection, MSPDependencyDirection depDir) where T : ITrackedPrjDependency
        {
            if (trackedDepCollection.Count == 0) { return; }

            var prjTaskForUID = Project.Tasks.UniqueID[trackedTask.NativeUniqueID];

            if (prjTaskForUID == null) { return; }

            var existingDependencies = GetExistingDependenciesDictionary(depDir, prjTaskForUID);
            // Check if dependency exists after edits (added tasks may have changed ids)

            var uidsToRemove = new List<string>();

            foreach (var dependency in trackedDepCollection.Values)
            {
                var uid = dependency.NativeUniqueID.ToString();

                // A link to a task that is itself reported as deleted is implied by that deletion,
                // so it is not reported again.
                if (DeletedTasks.ContainsKey(uid))
                {
                    uidsToRemove.Add(uid);
                }
                else if (!existingDependencies.ContainsKey(uid))
                {
                    // report anything that's not a deleted dependency that has been removed
                    // reporting on deleted dependencies seemed like unnecessary churn -- it would have caused double reporting
                    if (dependency.ChangeType != TrackedChangeType.Deleted)
                    {
                        uidsToRemove.Add(uid);
                    }
                }
                else if (dependency.ChangeType == TrackedChangeType.Deleted)
                {
                    // remove deleted dependencies (like the changed dependencies above)
                    // if they still exist, they were actually deleted, removed, and then
                    // readded after synchronousize
                    uidsToRemove.Add(uid);
                }
                else
                {
                    // update the NativeUniqueIDs of the tracked added tasks and the TrackingUniqueIDs of dependencies in
                    // changed tasks
                    if (AddedTasks.TryGetValue(uid, out var matchingAddedPrjTask))
                    {
                        dependency.UpdateUniqueIDs(matchingAddedPrjTask.NativeUniqueID, matchingAddedPrjTask.TrackingUniqueID);
                    }

                    // if it's a changed dependency, update the current type and lag with the current values from the project
                    // if the dependency is different from the recorded value, it will be added to the changed task details

                    if (dependency is IEditablePrjDependency trackedChangedDep)
                    {
                        var dependencyInProject = existingDependencies[uid];
                        trackedChangedDep.CurrentType = dependencyInProject.Type;

                        int curLag = dependencyInProject.Lag;
                        // A lag of zero is written as "0" with no conversion, so every zero lag
                        // compares the same whatever its lag type.
                        trackedChangedDep.CurrentLagString = curLag != 0
                            ? MSPDurationUtilities.ConvertDurationMinutesToDurationString(curLag, dependencyInProject.LagType, Project)
                            : 0.ToString();
                    }
                }
            }

            uidsToRemove.ForEach(k => trackedDepCollection.Remove(k));
        }

        /// <summary>
        /// Builds a map from the other task's unique ID (as a string) to the link. A task's
        /// TaskDependencies holds links in both directions, so only the direction that was asked
        /// for is kept.
        /// </summary>
        private static Dictionary<string, MSProject.TaskDependency> GetExistingDependenciesDictionary(MSPDependencyDirection depDir, MSProject.Task t)
        {
            var existingDependencies = new Dictionary<string, MSProject.TaskDependency>();

            var dependencies = t.TaskDependencies.ToArray();
            foreach (var dependency in dependencies)
            {
                var checkUid = depDir == MSPDependencyDirection.Predecessor ? dependency.To.UniqueID : dependency.From.UniqueID;
                if (t.UniqueID == checkUid)
                {
                    var otherDepUid = depDir == MSPDependencyDirection.Predecessor ? dependency.From.UniqueID : dependency.To.UniqueID;
                        // Two links between the same pair of tasks in one direction would throw on
                        // the duplicate key.
                        existingDependencies.Add(otherDepUid.ToString(), dependency);
                }
            }

            return existingDependencies;
        }

        /// <summary>
        /// Returns the editable task fields to compare, minus dates, link text, progress and cost
        /// fields, which are handled elsewhere or derived. Enterprise task fields that are saved in
        /// the schedule are added as well.
        /// </summary>
        private MSProject.PjField[] GetCheckTaskFields(MSProject.PjField[] fieldsToIgnore)
        {
            var fieldsHandled = new List<MSProject.PjField>();
            fieldsHandled.Add(MSProject.PjField.pjTaskStart);
            fieldsHandled.Add(MSProject.PjField.pjTaskFinish);
            fieldsHandled.Add(MSProject.PjField.pjTaskEstimated);
            fieldsHandled.Add(MSProject.PjField.pjTaskPredecessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskSuccessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskUniquePredecessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskUniqueSuccessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskWBSPredecessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskWBSSuccessors);
            fieldsHandled.Add(MSProject.PjField.pjTaskPercentComplete);
            fieldsHandled.Add(MSProject.PjField.pjTaskPercentWorkComplete);
            fieldsHandled.Add(MSProject.PjField.pjTaskWBS);
            fieldsHandled.Add(MSProject.PjField.pjTaskWork);
            fieldsHandled.Add(MSProject.PjField.pjTaskCost);
            fieldsHandled.Add(MSProject.PjField.pjTaskRemainingWork);
            fieldsHandled.Add(MSProject.PjField.pjTaskRemainingWork);
            fieldsHandled.Add(MSProject.PjField.pjTaskActualWork);
            fieldsHandled.Add(MSProject.PjField.pjTaskActualCost);
            fieldsHandled.Add(MSProject.PjField.pjTaskFixedCost);

            // The list may contain repeats. Except removes each one regardless.
            fieldsHandled.AddRange(fieldsToIgnore);

            // Get editable pjTask fields
            var allEditableTaskFields = MSPFieldHelper.GetEditableTaskFields().ToList();

            var fieldsToCheck = allEditableTaskFields.Except(fieldsHandled).ToList();

            // Enterprise fields can be dealt with because you have to go online and save them in order to get synchronized into the
            // offline version of the schedule
            var enterpriseCustomFieldsInSchedule = ContainerLocator.Container
                .Resolve<IProjectServerHelper>()
                .GetSavedEnterpriseFields()
                .Where(f => f.EntityType == MSPEntityType.Task)
                .Select(f => f.FieldConstant)
                .ToList();

            fieldsToCheck.AddRange(enterpriseCustomFieldsInSchedule);

            return fieldsToCheck.ToArray();
        }

        /// <summary>
        /// Refreshes each recorded field from the task and drops any field whose value has returned
        /// to the original. This removes changes that were later reverted.
        /// </summary>
        private void CleanTrackedFields(IEditablePrjTask changedTask)
        {
            var t = Project.Tasks.UniqueID[changedTask.NativeUniqueID];

            var uidsToRemove = new List<int>();

            foreach (var kvp in changedTask.ChangedFieldValues)
            {
                var currentValue = t.GetField((MSProject.PjField)kvp.Key);

                // The != operator compares references unless the value type defines equality. The
                // assignment only refreshes the stored value, and IsDifferent decides what is
                // kept.
                if (currentValue != kvp.Value.CurrentValue)
                {
                    kvp.Value.CurrentValue = currentValue;
                }

                if (!kvp.Value.IsDifferent)
                {
                    uidsToRemove.Add(kvp.Key);
                }
            }

            uidsToRemove.ForEach(k => changedTask.ChangedFieldValues.Remove(k));
        }

        #region File Methods

        public void ConvertChangesToJson(DirectoryInfo di)
        {
            // Nothing is written when there are no tracked changes, so no empty change file is
            // produced.
            if (!HasTrackedChanges) { return; }

            if (!di.Exists)
            {
                di.Create();
            }

            // PublishTime is set just before serialization so that it ends up in the file.
            PublishTime = DateTime.Now;
            var json = JsonConvert.SerializeObject(this, Formatting.Indented);

            // The time in the name uses 24-hour HH, so two saves made more than a second apart get
            // different names.
            var fileName = $"{Project.NameWithoutExtension()} Recorded Changes {DateTime.Now:yyyy-MM-dd_HHmmss}.tcs";

            if (!FileHelper.GetSafePath(di.FullName, fileName, out var fullPath))
            {
                return;
            }

            // A file with the same name is overwritten.
            if (File.Exists(fullPath)) { File.Delete(fullPath); }
            File.WriteAllText(fullPath, json);
        }

        public void ExportToExcel()
        {
            // Get the excelHelper
            var excelHelper = ContainerLocator.Container.Resolve<ISSIExcelHelper>();

            var addedTaskExcelModels = new List<AddedTaskExcelModel>();
            var deletedTaskExcelModels = new List<TrackedTaskExcelModel>();
            var changedTaskFieldExcelModels = new List<ChangedFieldExcelModel>();
            var changedDependenciesExcelModels = new List<ChangedDependencyExcelModel>();
            var addedDependenciesExcelModels = new List<AddedDependencyExcelModel>();
            var deletedDependencyExcelModels = new List<TrackedDependencyExcelModel>();
            var addedAssignmentExcelModels = new List<TrackedAssignmentExcelModel>();
            var deletedAssignmentExcelModels = new List<TrackedAssignmentExcelModel>();
            var changedAssignmentFieldExcelModels = new List<ChangedAssignmentFieldExcelModel>();
            var baselinePlanExcelModels = new List<TrackedSnapshotExcelModel>();
            var setInterimPlanExcelModels = new List<TrackedSnapshotExcelModel>();
            var clearedInterimPlanExcelModels = new List<TrackedSnapshotExcelModel>();

            foreach (var addedPrjTask in AddedTasks.Values)
            {
                addedTaskExcelModels.Add(AddedTaskExcelModel.FromAddedPrjTask(addedPrjTask));

                LoadEditableTaskChangeCollections(
                    changedTaskFieldExcelModels,
                    addedDependenciesExcelModels,
                    addedAssignmentExcelModels,
                    changedAssignmentFieldExcelModels,
                    addedPrjTask);
            }

            foreach (var delTask in DeletedTasks.Values)
            {
                // Deleted tasks carry no sub-collections, so each one becomes a single row.
                deletedTaskExcelModels.Add(ExcelModels.TrackedTaskExcelModel.FromTrackedTask(delTask));
            }

            foreach (var changedTask in ChangedTasks.Values)
            {
                LoadEditableTaskChangeCollections(
                    changedTaskFieldExcelModels,
                    addedDependenciesExcelModels,
                    addedAssignmentExcelModels,
                    changedAssignmentFieldExcelModels,
                    changedTask);


                // Changed and deleted links and deleted or changed assignments exist only for
                // changed tasks. For added tasks they were cleared or folded in during cleanup.
                foreach (var changedPred in changedTask.ChangedPredecessors.Values)
                {
                    changedDependenciesExcelModels.Add(ChangedDependencyExcelModel.FromChangedDependency(changedPred, MSPDependencyDirection.Predecessor, changedTask));
                }

                foreach (var changedSucc in changedTask.ChangedSuccessors.Values)
                {
                    changedDependenciesExcelModels.Add(ChangedDependencyExcelModel.FromChangedDependency(changedSucc, MSPDependencyDirection.Successor, changedTask));
                }

                foreach (var deletedPred in changedTask.DeletedPredecessors.Values)
                {
                    deletedDependencyExcelModels.Add(TrackedDependencyExcelModel.FromTrackedDependency(deletedPred, MSPDependencyDirection.Predecessor, changedTask));
                }

                foreach (var deletedSucc in changedTask.DeletedSuccessors.Values)
                {
                    deletedDependencyExcelModels.Add(TrackedDependencyExcelModel.FromTrackedDependency(deletedSucc, MSPDependencyDirection.Successor, changedTask));
                }

                foreach (var deletedAssignment in changedTask.DeletedAssignments.Values)
                {
                    deletedAssignmentExcelModels.Add(ExcelModels.TrackedAssignmentExcelModel.FromTrackedAssignment(deletedAssignment));
                }

                foreach (var changedAssignment in changedTask.ChangedAssignments.Values)
                {
                    foreach (var fieldValue in changedAssignment.ChangedFieldValues.Values)
                    {
                        changedAssignmentFieldExcelModels.Add(ExcelModels.ChangedAssignmentFieldExcelModel.FromChangedAssignmentField(_prjApp, fieldValue));
                    }
                }
            }

            foreach (var setBaselinePlan in SetBaselinePlans)
            {
                baselinePlanExcelModels.Add(TrackedSnapshotExcelModel.FromTrackedSnapshot(setBaselinePlan));
            }

            foreach (var setInterimPlan in SetInterimPlans)
            {
                setInterimPlanExcelModels.Add(SetSnapshotExcelModel.FromTrackedSetSnapshot(setInterimPlan));
            }

            foreach (var clearedInterimPlan in ClearedInterimPlans)
            {
                clearedInterimPlanExcelModels.Add(TrackedSnapshotExcelModel.FromTrackedSnapshot(clearedInterimPlan));
            }


            // Any file with the same name is deleted beforehand, so the package starts as a new
            // workbook.
            var fileInfo = GetFileInfoForExport();

            // Create once the ExcelPackage is using statement so that it will go away when finished with it.
            using (var package = new ExcelPackage(fileInfo))
            {
                // Create the sheets after load up
                excelHelper.CreateExcelSheetFromList<AddedTaskExcelModel>(addedTaskExcelModels.ToList(), package, "Added Tasks");
                excelHelper.CreateExcelSheetFromList<TrackedTaskExcelModel>(deletedTaskExcelModels.ToList(), package, "Deleted Tasks");
                excelHelper.CreateExcelSheetFromList<ChangedFieldExcelModel>(changedTaskFieldExcelModels.ToList(), package, "Changed Task Fields");

                excelHelper.CreateExcelSheetFromList<AddedDependencyExcelModel>(addedDependenciesExcelModels.ToList(), package, "Added Dependencies");
                excelHelper.CreateExcelSheetFromList<TrackedDependencyExcelModel>(deletedDependencyExcelModels.ToList(), package, "Deleted Dependencies");
                excelHelper.CreateExcelSheetFromList<ChangedDependencyExcelModel>(changedDependenciesExcelModels.ToList(), package, "Changed Dependencies");

                excelHelper.CreateExcelSheetFromList<TrackedAssignmentExcelModel>(addedAssignmentExcelModels.ToList(), package, "Added Assignments");
                excelHelper.CreateExcelSheetFromList<TrackedAssignmentExcelModel>(deletedAssignmentExcelModels.ToList(), package, "Deleted Assignments");
                excelHelper.CreateExcelSheetFromList<ChangedAssignmentFieldExcelModel>(changedAssignmentFieldExcelModels.ToList(), package, "Changed Agn Fields");

                excelHelper.CreateExcelSheetFromList<TrackedSnapshotExcelModel>(baselinePlanExcelModels, package, "Set Baseline Plans");
                excelHelper.CreateExcelSheetFromList<TrackedSnapshotExcelModel>(setInterimPlanExcelModels, package, "Set Interim Plans");
                excelHelper.CreateExcelSheetFromList<TrackedSnapshotExcelModel>(clearedInterimPlanExcelModels, package, "Cleared Interim Plans");

                package.Save();
            }

            // The workbook is opened with the shell's default handler for .xlsx files.
            Process.Start(fileInfo.FullName);
        }

        private FileInfo GetFileInfoForExport()
        {
            // This name uses 12-hour hh with no AM/PM, so exports made 12 hours apart within the
            // same day get the same name, and the later one replaces the earlier one.
            var fileName = Project.NameWithoutExtension() + "_Recorded_Changes_" + DateTime.Now.ToString("yyyy-MM-dd_hhmmss") + ".xlsx";
            var filePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SSI_Tools", "Exports", "Tracked Changes", "Excel Exports", fileName);
            var fileInfo = new FileInfo(filePath);

            if (File.Exists(filePath))
            {
                File.Delete(filePath);
            }

            if (!fileInfo.Directory.Exists)
            {
                fileInfo.Directory.Create();
            }

            return fileInfo;
        }

        private void LoadEditableTaskChangeCollections(
            List<ChangedFieldExcelModel> changedTaskFields, 
            List<AddedDependencyExcelModel> addedDependencies, 
            List<TrackedAssignmentExcelModel> addedAssignments,
            List<ChangedAssignmentFieldExcelModel> changedAssignmentFields,
            IEditablePrjTask changedTask)
        {
            // Load changed fields
            foreach (var field in changedTask.ChangedFieldValues.Values)
            {
                // Avoid the Task UID field for added tasks.
                if (changedTask.ChangeType == TrackedChangeType.Added && field.RecordedField == 188743694) { continue; }

                changedTaskFields.Add(ChangedFieldExcelModel.FromChangedTaskField(_prjApp, field));
            }

            // Load added dependencies
            foreach (var addedPred in changedTask.AddedPredecessors.Values)
            {
                addedDependencies.Add(AddedDependencyExcelModel.FromAddedDependency(addedPred, MSPDependencyDirection.Predecessor, changedTask));
            }

            foreach (var addedPred in changedTask.AddedSuccessors.Values)
            {
                addedDependencies.Add(AddedDependencyExcelModel.FromAddedDependency(addedPred, MSPDependencyDirection.Successor, changedTask));
            }

            foreach (var addedAssignment in changedTask.AddedAssignments.Values)
            {
                addedAssignments.Add(ExcelModels.TrackedAssignmentExcelModel.FromTrackedAssignment(addedAssignment));

                foreach (var fieldValue in addedAssignment.ChangedFieldValues.Values)
                {
                    changedAssignmentFields.Add(ExcelModels.ChangedAssignmentFieldExcelModel.FromChangedAssignmentField(_prjApp, fieldValue));
                }
            }
        }

        /// <summary>
        /// Loads a saved change file and exports it to Excel. Live project objects are ignored
        /// during JSON serialization, so the loaded data is placed in a new instance built on the
        /// current Project.
        /// </summary>
        public void ConvertJsonToExcel()
        {
            var fileName = FileHelper.BrowseForJSONFile("Browse for Json file");

            if (File.Exists(fileName))
            {
                var json = File.ReadAllText(fileName);

                try
                {
                    // Any read or export failure is swallowed, so a bad file gives no workbook and
                    // no message.
                    var rc = new RecordedChanges(Project, _pk, _fieldHelper);
                    JsonConvert.PopulateObject(json, rc);

                    rc.ExportToExcel();
                }
                catch (Exception) { }
            }
        }

        #endregion File Methods

        #region Helpers

        public override void ClearChanges()
        {
            base.ClearChanges();
            // A cleared recording has nothing left to download.
            ChangesNeedToBeDownloaded = false;
        }

        protected override bool GetHasTrackedChanges()
        {
            // Assignments that are waiting to be reconciled count as changes even before they are
            // attached to a task.
            return base.GetHasTrackedChanges() || AddedAssignments.Count > 0;
        }

        #endregion Helpers

        #region Cleanup Methods

        public void Dispose()
        {
            // Only the reference to the project object is released. The application reference in
            // _prjApp is kept.
            Project = null;
        }

        #endregion Cleanup Methods
    }
}
