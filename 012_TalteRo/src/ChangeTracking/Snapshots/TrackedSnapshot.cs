/*
 * Base for every snapshot event: it records when the snapshot was taken, its type, the target
 * fields and whether it applied to all or selected tasks. Subclasses supply the change message and
 * the SnapshotAction. Tracking IDs are held twice. TrackingUniqueIDsSnapshotted is serialized and
 * is filled from the selected tasks by SetTrackingUniqueIdsSnapshotted.
 * TrackingUniqueIDsToSnapshot is JSON-ignored and is rebuilt from it after deserialization. The
 * message builders prefer the working set and fall back to the stored one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using System.Runtime.Serialization;

namespace TalteRo.ChangeTracking.Snapshots
{
    public abstract class TrackedSnapshot : AcceptableTrackedChange, ITrackedSnapshot
    {
        [JsonProperty]
        public DateTime Timestamp
        {
            get;
            protected set;
        }

        [JsonProperty]
        public SnapshotType SnapshotType
        {
            get;
            protected set;
        }

        [JsonProperty]
        public MSPSelectionOption ForType
        {
            get;
            protected set;
        }

        [JsonProperty]
        public PjSaveBaselineTo SnapshotFields
        {
            get;
            protected set;
        }

        /// <summary>
        /// Recomputed from the subclass on every read and left out of JSON, so it cannot drift from
        /// the concrete type.
        /// </summary>
        [JsonIgnore]
        public SnapshotAction SnapshotAction
        {
            get
            {
                return this.GetSnapshotAction();
            }
        }

        /// <summary>
        /// Stays empty when ForType is AllTasks, because SetTrackingUniqueIdsSnapshotted returns
        /// before touching it.
        /// </summary>
        public HashSet<string> TrackingUniqueIDsSnapshotted { get; set; } = new HashSet<string>();

        [JsonIgnore]
        public HashSet<string> TrackingUniqueIDsToSnapshot { get; set; } = new HashSet<string>();

        protected abstract SnapshotAction GetSnapshotAction();

        public TrackedSnapshot(SnapshotType snapshotType, PjSaveBaselineTo snapshotFields, MSPSelectionOption forType)
        {
            // Local time at construction. Deserialized instances get the stored value afterwards.
            this.Timestamp = DateTime.Now;
            this.SnapshotType = snapshotType;
            this.SnapshotFields = snapshotFields;
            this.ForType = forType;
            this.NodeType = TrackedChangeNodeType.Snapshot;
            this.ChangeType = TrackedChangeType.Changed;
        }

        [OnDeserialized()]
        internal void OnDeserializedMethod(StreamingContext context)
        {
            // A new set is built instead of sharing the instance, so later edits to the working
            // set leave the serialized set untouched.
            this.TrackingUniqueIDsToSnapshot = new HashSet<string>(this.TrackingUniqueIDsSnapshotted);
        }

        /// <summary>
        /// Checks in order: all tasks, then the working set, then the stored set. Example: ForType
        /// SelectedTasks, an empty working set and stored {A, B} give "A, B".
        /// </summary>
        protected string GetOnMessage()
        {
            string onMessage;
            if (this.ForType == MSPSelectionOption.AllTasks)
            {
                onMessage = "all tasks";
            }
            else if (this.TrackingUniqueIDsToSnapshot.Count > 0)
            {
                onMessage = string.Join(", ", this.TrackingUniqueIDsToSnapshot);
            }
            else
            {
                onMessage = string.Join(", ", this.TrackingUniqueIDsSnapshotted);
            }

            return onMessage;
        }

        public void SetTrackingUniqueIdsSnapshotted(PjField trackingUniqueIDField, Microsoft.Office.Interop.MSProject.Tasks tsks)
        {
            if (this.ForType == MSPSelectionOption.AllTasks)
            {
                // snapshot applied to all tasks, so don't bother listing TIDs
                return;
            }

            // Cleared first so IDs from an earlier selection do not linger.
            this.TrackingUniqueIDsSnapshotted.Clear();
            foreach (Task tsk in tsks)
            {
                // Null entries in the collection are skipped.
                if (tsk != null)
                {
                    this.TrackingUniqueIDsSnapshotted.Add(tsk.GetField(trackingUniqueIDField));
                }
            }
        }

        /// <summary>
        /// The verbose message is used, or ChangeMessage when it is blank. The text is replaced by
        /// an explicit ID list only for SelectedTasks with a non-empty working set.
        /// </summary>
        public string GetDetailedChangeMessage()
        {
            string verbose = this.VerboseChangeMessage;

            if (string.IsNullOrWhiteSpace(verbose))
            {
                verbose = this.ChangeMessage;
            }

            if (this.ForType == MSPSelectionOption.SelectedTasks &&
                this.TrackingUniqueIDsToSnapshot.Count > 0)
            {
                // Only ClearedInterimPlan reads CLEARED. A SetInterimPlan event also reads SET
                // here, not COPIED.
                string action = this.EventType == AcceptableChangeType.ClearedInterimPlan ? "CLEARED" : "SET";
                verbose = action + " " + MSPApplicationUtilities.GetSnapshotName(this.SnapshotFields) + " on the following Tracking Unique IDs:\n\n" +
                    string.Join(", ", this.TrackingUniqueIDsToSnapshot);
            }

            return verbose;
        }
    }
}
