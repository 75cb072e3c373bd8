/*
 * Records edits to an existing task: changed field values, plus added, changed and deleted
 * predecessors, successors and assignments. Each kind is kept in its own dictionary and serialized
 * with its own custom converter. HasAnyDifferences is true as long as any of the ten dictionaries
 * has an entry, so it tells whether the record holds anything. Unlike an added task, it always
 * allows deleted and changed child changes. Its dependency and assignment checks go through the
 * shared helper, whose ChangedPrjTask branch also inspects the deleted and changed dictionaries.
 */
using System.Collections.Generic;
using TalteRo.ChangeTracking.Assignments;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.JsonConversion;
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking.Tasks
{
    public class ChangedPrjTask : TrackedPrjTask, IEditablePrjTask
    {
        [JsonIgnore]
        public bool HasAnyDifferences
        {
            get
            {
                // Not serialized. It is recomputed from the dictionaries on each read.
                return this.GetHasAnyDifferences();
            }
        }

        [JsonIgnore]
        [EpplusIgnore]
        public bool HasTrackedDependencies
        {
            get
            {
                return EditableTaskHelper.GetHasTrackedDependencies(this);
            }
        }
        [JsonIgnore]
        [EpplusIgnore]
        public bool HasTrackedAssignments
        {
            get
            {
                return EditableTaskHelper.GetHasTrackedAssignments(this);
            }
        }

        [JsonIgnore]
        [EpplusIgnore]
        public bool CanHaveDeletedAndChangedChildChanges
        {
            get
            {
                // Fixed at true. AddedPrjTask allows this only when the task was pasted.
                return true;
            }
        }

        /// <summary>
        /// Keyed by field constant, the same way as in AddedPrjTask.
        /// </summary>
        [JsonConverter(typeof(ChangedTaskFieldValuesDictionaryConverter))]
        public Dictionary<int, ChangedFieldValue<IEditablePrjTask>> ChangedFieldValues { get; set; } = new Dictionary<int, ChangedFieldValue<IEditablePrjTask>>();

        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        public Dictionary<string, AddedPrjDependency> AddedPredecessors { get; set; } = new Dictionary<string, AddedPrjDependency>();

        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        public Dictionary<string, AddedPrjDependency> AddedSuccessors { get; set; } = new Dictionary<string, AddedPrjDependency>();

        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        public Dictionary<string, ChangedPrjDependency> ChangedPredecessors { get; set; } = new Dictionary<string, ChangedPrjDependency>();

        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        public Dictionary<string, ChangedPrjDependency> ChangedSuccessors { get; set; } = new Dictionary<string, ChangedPrjDependency>();

        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        public Dictionary<string, DeletedPrjDependency> DeletedPredecessors { get; set; } = new Dictionary<string, DeletedPrjDependency>();

        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        public Dictionary<string, DeletedPrjDependency> DeletedSuccessors { get; set; } = new Dictionary<string, DeletedPrjDependency>();

        [JsonConverter(typeof(AddedAssignmentDictionaryConverter))]
        public Dictionary<int, AddedPrjAssignment> AddedAssignments { get; set; } = new Dictionary<int, AddedPrjAssignment>();

        [JsonConverter(typeof(DeletedAssignmentDictionaryConverter))]
        public Dictionary<int, DeletedPrjAssignment> DeletedAssignments { get; set; } = new Dictionary<int, DeletedPrjAssignment>();

        [JsonConverter(typeof(ChangedAssignmentDictionaryConverter))]
        public Dictionary<int, ChangedPrjAssignment> ChangedAssignments { get; set; } = new Dictionary<int, ChangedPrjAssignment>();

        /// <summary>
        /// Used both by Json.NET and by TrackedPrjTask.FromTask, which passes the tracking ID read
        /// from the task field.
        /// </summary>
        [JsonConstructor]
        public ChangedPrjTask(int nativeUniqueID, string trackingUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;
            this.TrackingUniqueID = trackingUniqueID;
            this.NodeType = TrackedChangeNodeType.Task;
            this.ChangeType = TrackedChangeType.Changed;
        }

        /// <summary>
        /// Takes only the native ID. TrackingUniqueID stays null until ChangeTaskInfo or
        /// UpdateUniqueIDs sets it.
        /// </summary>
        public ChangedPrjTask(Task t)
        {
			this.NodeType = TrackedChangeNodeType.Task;
            this.ChangeType = TrackedChangeType.Changed;
            this.NativeUniqueID = t.UniqueID;
        }

        private bool GetHasAnyDifferences()
        {

            // Example: a record whose only entry is one deleted assignment still returns true. Ten
            // empty dictionaries give false.
            if (this.ChangedFieldValues.Count > 0 ||
                this.ChangedPredecessors.Count > 0 || this.AddedPredecessors.Count > 0 || this.DeletedPredecessors.Count > 0 ||
                this.ChangedSuccessors.Count > 0 || this.AddedSuccessors.Count > 0 || this.DeletedSuccessors.Count > 0 ||
                this.ChangedAssignments.Count > 0 || this.DeletedAssignments.Count > 0 || this.AddedAssignments.Count > 0)
            {
                return true;
            }

            return false;
        }
    }
}
