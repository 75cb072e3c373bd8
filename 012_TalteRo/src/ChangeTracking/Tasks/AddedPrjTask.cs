/*
 * Records a task added in Project, either new or pasted, with where it was inserted and every
 * field, dependency and assignment change made to it afterwards. The live-task constructor gives
 * it a fresh GUID tracking ID and finds the task above it by row ID to record its position. The
 * JSON constructor restores only the IDs, and Json.NET fills the other public properties.
 * Contingencies lists other added items this one depends on. The change message is built from the
 * above-task ID and the paste source.
 */
using Exception = System.Exception;
using System;
using System.Collections.Generic;
using TalteRo.ChangeTracking.Assignments;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.JsonConversion;
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking.Tasks
{
    public class AddedPrjTask : AcceptableTrackedPrjTask, IEditablePrjTask, IPossibilyContingentOnAddedItems, IAcceptableAddedItem
    {
        /// <summary>
        /// Backing field for AddedFromPaste, so its setter can also update
        /// CanHaveDeletedAndChangedChildChanges.
        /// </summary>
        private bool _addedFromPaste;
        [EpplusIgnore]
        public string AboveTrackingUniqueID
        {
            get;
            set;
        }

        [JsonIgnore]
        public string Name
        {
            get
            {
                // Recomputed on every read from the changed field values, and not serialized.
                return this.GetAddedTaskName();
            }
        }

        public bool AddedFromPaste
        {
            get
            {
                return this._addedFromPaste;
            }

            set
            {
                // Setting this also sets CanHaveDeletedAndChangedChildChanges to the same value: a
                // pasted task accepts deleted and changed child changes, and a new one does not.
                this._addedFromPaste = value;
                this.CanHaveDeletedAndChangedChildChanges = value;
            }
        }

        public string PastedTrackingUniqueID
        {
            get;
            set;
        }

        public short OutlineLevelRelativeToAboveTask
        {
            get;
            set;
        }

        [EpplusIgnore]
        public bool HasTrackedDependencies
        {
            get
            {
                return EditableTaskHelper.GetHasTrackedDependencies(this);
            }
        }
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
            get;
            private set;
        }

        public bool IsContingentOnAddedItems
        {
            get
            {
                // True only when the list exists and has at least one entry.
                return this.Contingencies != null && this.Contingencies.Count > 0;
            }
        }

        /// <summary>
        /// Keyed by field constant. The entry under 188743694 is what HasName and Name read.
        /// </summary>
        [JsonConverter(typeof(ChangedTaskFieldValuesDictionaryConverter))]
        public Dictionary<int, ChangedFieldValue<IEditablePrjTask>> ChangedFieldValues { get; set; } = new Dictionary<int, ChangedFieldValue<IEditablePrjTask>>();

        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        public Dictionary<string, AddedPrjDependency> AddedPredecessors { get; set; } = new Dictionary<string, AddedPrjDependency>();
        [JsonConverter(typeof(AddedDependencyDictionaryConverter))]
        public Dictionary<string, AddedPrjDependency> AddedSuccessors { get; set; } = new Dictionary<string, AddedPrjDependency>();
        [JsonConverter(typeof(AddedAssignmentDictionaryConverter))]
        public Dictionary<int, AddedPrjAssignment> AddedAssignments { get; set; } = new Dictionary<int, AddedPrjAssignment>();

        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        public Dictionary<string, ChangedPrjDependency> ChangedPredecessors { get; set; } = new Dictionary<string, ChangedPrjDependency>();
        [JsonConverter(typeof(ChangedDependencyDictionaryConverter))]
        public Dictionary<string, ChangedPrjDependency> ChangedSuccessors { get; set; } = new Dictionary<string, ChangedPrjDependency>();
        [JsonConverter(typeof(ChangedAssignmentDictionaryConverter))]
        public Dictionary<int, ChangedPrjAssignment> ChangedAssignments { get; set; } = new Dictionary<int, ChangedPrjAssignment>();

        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        public Dictionary<string, DeletedPrjDependency> DeletedPredecessors { get; set; } = new Dictionary<string, DeletedPrjDependency>();
        [JsonConverter(typeof(DeletedDependencyDictionaryConverter))]
        public Dictionary<string, DeletedPrjDependency> DeletedSuccessors { get; set; } = new Dictionary<string, DeletedPrjDependency>();
        [JsonConverter(typeof(DeletedAssignmentDictionaryConverter))]
        public Dictionary<int, DeletedPrjAssignment> DeletedAssignments { get; set; } = new Dictionary<int, DeletedPrjAssignment>();

        public List<IAcceptableAddedItem> Contingencies { get; private set; } = new List<IAcceptableAddedItem>();

        [JsonConstructor]
        public AddedPrjTask(int nativeUniqueID, string trackingUniqueID)
        {
            // Sets change, event and node types before the IDs, as the other constructor does.
            this.InitializeBaseProperties();

            this.NativeUniqueID = nativeUniqueID;
            this.TrackingUniqueID = trackingUniqueID;
        }

        public AddedPrjTask(Task t, PjField trackingUIDField)
        {
            this.InitializeBaseProperties();
            
            this.NativeUniqueID = t.UniqueID;
            // The tracking ID is a new GUID. trackingUIDField is read only for the task above.
            this.TrackingUniqueID = System.Guid.NewGuid().ToString();

            Project project = t.ProjectObject();
            // Row IDs are one-based, so the task above has ID minus one. Example: ID 5 looks up
            // Tasks[4], and ID 1 gives 0 and uses the project summary task.
            int atid = t.ID - 1;
            Task aboveTask;
            if (atid > 0)
            {
                try
                {
                    aboveTask = project.Tasks[atid];
                }
                catch (Exception)
                {
                    // If the index lookup throws, the last task in the collection is taken
                    // instead.
                    aboveTask = project.Tasks[project.Tasks.Count];
                }
            }
            else
            {
                aboveTask = project.ProjectSummaryTask;
            }
            
            // When aboveTask is null, AboveTrackingUniqueID stays null and the change message
            // drops its "below" part.
            if (aboveTask != null)
            {
                this.AboveTrackingUniqueID = aboveTask.GetField(trackingUIDField);
                if (string.IsNullOrWhiteSpace(this.AboveTrackingUniqueID))
                {
                    this.AboveTrackingUniqueID = aboveTask.UniqueID.ToString();
                }
            }
        }

        private void InitializeBaseProperties()
        {
            this.ChangeType = TrackedChangeType.Added;
            this.EventType = AcceptableChangeType.AddedTask;
            this.NodeType = TrackedChangeNodeType.Task;
        }

        public bool HasName()
        {
            // True as soon as an entry exists under this key, whatever its value.
            if (this.ChangedFieldValues.ContainsKey(188743694))
            {
                return true;
            }
            return false;
        }

        private string GetAddedTaskName()
        {
            ChangedFieldValue<IEditablePrjTask> nameValue;
            this.ChangedFieldValues.TryGetValue(188743694, out nameValue);
            if (nameValue != null)
            {
                // Example: value Design with tracking ID abc gives "\"Design\" (abc)". Without the
                // entry, only the tracking ID is returned.
                return "\"" + nameValue.CurrentValue + "\" (" + this.TrackingUniqueID + ")";
            }
            return this.TrackingUniqueID;
        }

        protected override string GetChangeMessage()
        {
            string message;

            string aboveTidMessagePart = string.Empty;

            if (!string.IsNullOrWhiteSpace(this.AboveTrackingUniqueID))
            {
                aboveTidMessagePart = " below " + this.AboveTrackingUniqueID;
            }

            // Example: pasted below X from Y gives "ADDED task below X via COPY/PASTE of Y".
            // Otherwise the result is "ADDED new task below X".
            if (this.AddedFromPaste)
            {
                message = "ADDED task" + aboveTidMessagePart + " via COPY/PASTE of " + this.PastedTrackingUniqueID;
            }
            else
            {
                message = "ADDED new task" + aboveTidMessagePart;
            }

            return message;
        }
    }
}
