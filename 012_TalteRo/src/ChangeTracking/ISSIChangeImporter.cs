/*
 * Declares the importer's operations: one Accept method per kind of recorded change, each
 * returning an AttemptedAcceptedChangeResult, plus lookups between tracking IDs and project tasks.
 * It carries ChangeImporterSettings through ISSIChangeTrackingTool and is disposable.
 */
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.JsonConversion;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using System;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking
{
    public interface ISSIChangeImporter : ISSIChangeTrackingTool<ChangeImporterSettings>, IDisposable
    {
        bool FirstTimeUsing { get; }

        Project ImportingProject { get; set; }
        AttemptedAcceptedChangeResult AcceptAddedDependency(AddedPrjDependency addedDep);
        AttemptedAcceptedChangeResult AcceptAddedTask(AddedPrjTask trackedAddedTask);

        /// <summary>
        /// Takes the added task's previous tracking ID along with the changes, so entries that
        /// still refer to that old string can be matched after acceptance.
        /// </summary>
        void UpdateChangesAfterAddedTask(IEnumerable<IAcceptableTrackedChange> changes, AddedPrjTask addedTask, string oldTrackingUID);

        AttemptedAcceptedChangeResult AcceptChangedDependency(ChangedPrjDependency changedDependency);

        /// <summary>
        /// General entry point taking any IChangedFieldValue; the two methods below take the task
        /// and assignment specializations.
        /// </summary>
        AttemptedAcceptedChangeResult AcceptChangedField(IChangedFieldValue changedField);

        AttemptedAcceptedChangeResult AcceptChangedTaskField(ChangedFieldValue<IEditablePrjTask> changedTaskField);

        AttemptedAcceptedChangeResult AcceptChangedAssignmentField(ChangedFieldValue<ChangeTracking.Assignments.IEditablePrjAssignment> changedAssignmentField);

        AttemptedAcceptedChangeResult AcceptDeletedDependency(DeletedPrjDependency deletedDependency);

        AttemptedAcceptedChangeResult AcceptDeletedTask(DeletedPrjTask trackedDeletedTask);

        AttemptedAcceptedChangeResult AcceptDeletedAssignment(DeletedPrjAssignment trackedDeletedAssignment);

        AttemptedAcceptedChangeResult AcceptAddedAssignment(AddedPrjAssignment trackedAddedAssignment);

        /// <summary>
        /// Each snapshot method takes setFilterAndSelect, which is true when a caller omits it.
        /// </summary>
        AttemptedAcceptedChangeResult AcceptTrackedSnapshot(Snapshots.ITrackedSnapshot trackedSnapshot, bool setFilterAndSelect = true);

        AttemptedAcceptedChangeResult AcceptSetBaselinePlan(Snapshots.TrackedSetBaselinePlan trackedSetBaselinePlan, bool setFilterAndSelect = true);

        AttemptedAcceptedChangeResult AcceptSetInterimPlan(Snapshots.TrackedSetInterimPlan trackedSetInterimPlan, bool setFilterAndSelect = true);

        AttemptedAcceptedChangeResult AcceptClearedInterimPlan(Snapshots.TrackedClearedInterimPlan trackedSetInterimPlan, bool setFilterAndSelect = true);

        void LoadUidDictionary();

        /// <summary>
        /// A string-to-int map, the same shape as a tracking ID paired with a native unique ID.
        /// </summary>
        Dictionary<string, int> GetUidDictionary();

        List<string> GetSnapshottedTrackingUniqueIdsInProject(ITrackedSnapshot trackedSnapshot);

        /// <summary>
        /// Task here is the MS Project interop Task, since System.Threading.Tasks is not imported
        /// in this file.
        /// </summary>
        Task GetTaskFromTrackingUID(string trackingUID);

    }
}
