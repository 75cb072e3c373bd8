/*
 * Records an event that set baseline fields. The constructor fixes the event type, and the
 * overrides give a "SET ... on ..." message and the SET action.
 */
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Snapshots
{
    public class TrackedSetBaselinePlan : TrackedSnapshot
    {
        public bool RollupToSelectedSummaryTasks
        {
            get;
            set;
        }

        public bool RollupToAllSummaryTasks
        {
            get;
            set;
        }

        /// <summary>
        /// Json.NET builds the object through this constructor, so a deserialized instance also
        /// gets EventType SetBaselinePlan. The base constructor stamps the current time, and
        /// Json.NET then overwrites it from the stored Timestamp.
        /// </summary>
        [JsonConstructor]
        public TrackedSetBaselinePlan(SnapshotType snapshotType, PjSaveBaselineTo to, MSPSelectionOption selection)
            : base(snapshotType, to, selection)
        {
            this.EventType = AcceptableChangeType.SetBaselinePlan;
        }

        protected override string GetChangeMessage()
        {
            return "SET " + MSPApplicationUtilities.GetSnapshotName(this.SnapshotFields) + " on " + this.ForType.DescriptionAttr();
        }

        protected override SnapshotAction GetSnapshotAction()
        {
            return SnapshotAction.SET;
        }
    }
}
