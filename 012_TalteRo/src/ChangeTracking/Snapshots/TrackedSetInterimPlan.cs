/*
 * Records a copy of one set of plan fields into interim plan fields. It keeps the source in Copy
 * alongside the inherited target SnapshotFields.
 */
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Snapshots
{
    public class TrackedSetInterimPlan : TrackedSnapshot
    {
        /// <summary>
        /// The private setter is reachable for Json.NET through JsonProperty, and the constructor
        /// also takes copy, so the source survives a round trip.
        /// </summary>
        [JsonProperty]
        public PjSaveBaselineFrom Copy
        {
            get;
            private set;
        }

        [JsonConstructor]
        public TrackedSetInterimPlan(SnapshotType snapshotType, PjSaveBaselineFrom copy, PjSaveBaselineTo to, MSPSelectionOption selection)
            : base(snapshotType, to, selection)
        {
            this.Copy = copy;
            this.EventType = AcceptableChangeType.SetInterimPlan;
        }

        protected override string GetChangeMessage()
        {
            // Example shape: "COPIED <source name> into <target name> on <selection description>".
            return "COPIED " + MSPApplicationUtilities.GetSnapshotName(this.Copy) + " into " + MSPApplicationUtilities.GetSnapshotName(this.SnapshotFields)
                + " on " + this.ForType.DescriptionAttr();
        }

        protected override SnapshotAction GetSnapshotAction()
        {
            // A copy into interim fields reports the same SET action as setting a baseline.
            return SnapshotAction.SET;
        }
    }
}
