/*
 * Builds summary tree rows for edited tasks. Each task gets a row under the given parent, and each
 * kind of change it carries, from changed field values through added, changed and deleted
 * predecessors and successors to added, deleted and changed assignments, goes beneath that row as
 * a labelled group. The saved field name maps reach only the field and assignment groups, and the
 * progress keeper advances once per task.
 */
using MibeTra.Models;
using System.Collections.Generic;
using MSProjectUtilities;
using CyraVik.Common.ProgressIndication;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Tasks;

namespace MibeTra.ViewModels.ChangeTracking
{
    internal static partial class ChangeTrackingSummaryHelper
    {
        /// <summary>
        /// One row per added or changed task under <paramref name="parent"/>, holding its changed fields,
        /// dependencies and assignments. A changed task is no change by itself, so its row must have children.
        /// </summary>
        private static void AddEditableTaskHierarchicalItems<T>(IEnumerable<T> tasks, IMSPHelper mspHelper, IProgressKeeper pk,
            TrackedChangeHierarchicalItem parent, Dictionary<int, string> savedTaskFieldNames, Dictionary<int, string> savedAssignmentFieldNames)
            where T : IEditablePrjTask
        {
            foreach (T task in tasks)
            {
                // A task that is not an IAcceptableTrackedChange gets a null change, an empty
                // message and true for change == null.
                var change = task as IAcceptableTrackedChange;
                var taskHI = CreateHierarchicalItem(parent, task.TrackingUniqueID, change == null, change?.ChangeMessage ?? string.Empty, change);
                AddHierarchicalItemsFromCollection(task.ChangedFieldValues.Values, taskHI, "Changed Fields", mspHelper, savedTaskFieldNames);
                AddHierarchicalItemsFromCollection(task.AddedPredecessors.Values, taskHI, "Added Predecessors", mspHelper);
                AddHierarchicalItemsFromCollection(task.ChangedPredecessors.Values, taskHI, "Changed Predecessors", mspHelper);
                AddHierarchicalItemsFromCollection(task.DeletedPredecessors.Values, taskHI, "Deleted Predecessors", mspHelper);
                AddHierarchicalItemsFromCollection(task.AddedSuccessors.Values, taskHI, "Added Successors", mspHelper);
                AddHierarchicalItemsFromCollection(task.ChangedSuccessors.Values, taskHI, "Changed Successors", mspHelper);
                AddHierarchicalItemsFromCollection(task.DeletedSuccessors.Values, taskHI, "Deleted Successors", mspHelper);
                // Added assignments are the only group given both the task and the assignment name
                // maps.
                AddHierarchicalItemsFromCollection(task.AddedAssignments.Values, taskHI, "Added Assignments", mspHelper, savedTaskFieldNames, savedAssignmentFieldNames);
                AddHierarchicalItemsFromCollection(task.DeletedAssignments.Values, taskHI, "Deleted Assignments", mspHelper);
                AddChangedAssignmentsHierarchicalItems(mspHelper, savedAssignmentFieldNames, task, taskHI);
                // Once per task: for three tasks the keeper advances three times.
                pk.IncrementProgressValue();
            }
        }
    }
}
