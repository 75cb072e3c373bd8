/*
 * Extends a tracked task with every child change recorded on it: added, changed and deleted
 * dependencies split by predecessor and successor, assignment changes, and changed field values
 * typed back to this interface.
 */
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.JsonConversion;
using TalteRo.ChangeTracking.Tasks;
using TalteRo.DependencyAnalysis;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Tasks
{
    public interface IEditablePrjTask : ITrackedPrjTask, ICanHaveChangedFieldValues<IEditablePrjTask>
    {
        /// <summary>
        /// Dependency maps are keyed by string, and each change kind has its own converter.
        /// </summary>
        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        Dictionary<string, AddedPrjDependency> AddedPredecessors { get; set; }
        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        Dictionary<string, AddedPrjDependency> AddedSuccessors { get; set; }

        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        Dictionary<string, ChangedPrjDependency> ChangedPredecessors { get; set; }
        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        Dictionary<string, ChangedPrjDependency> ChangedSuccessors { get; set; }

        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        Dictionary<string, DeletedPrjDependency> DeletedPredecessors { get; set; }
        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        Dictionary<string, DeletedPrjDependency> DeletedSuccessors { get; set; }

        /// <summary>
        /// Assignment maps are keyed by int instead of string.
        /// </summary>
        [JsonConverter(typeof(AddedAssignmentDictionaryConverter))]
        Dictionary<int, AddedPrjAssignment> AddedAssignments { get; set; }

        [JsonConverter(typeof(DeletedAssignmentDictionaryConverter))]
        Dictionary<int, DeletedPrjAssignment> DeletedAssignments { get; set; }

        [JsonConverter(typeof(ChangedAssignmentDictionaryConverter))]
        Dictionary<int, ChangedPrjAssignment> ChangedAssignments { get; set; }

        /// <summary>
        /// Both this flag and the next are left out of JSON.
        /// </summary>
        [JsonIgnore]
        bool HasTrackedDependencies { get; }

        [JsonIgnore]
        bool HasTrackedAssignments { get; }

        /// <summary>
        /// Not marked JsonIgnore, so unlike the two flags above it, it is written when a task is
        /// serialized.
        /// </summary>
        bool CanHaveDeletedAndChangedChildChanges { get; }

    }
}
