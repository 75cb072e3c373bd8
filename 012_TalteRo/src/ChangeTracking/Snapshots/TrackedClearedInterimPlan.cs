/*
 * Records an event that cleared interim plan fields. The constructor fixes the event type, and the
 * overrides supply the change message and the CLEARED action.
 */
using System.Linq;
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Snapshots
{
    public class TrackedClearedInterimPlan : TrackedSnapshot
    {
        [JsonConstructor]
        public TrackedClearedInterimPlan(SnapshotType snapshotType, PjSaveBaselineTo snapshotFields, MSPSelectionOption selection)
            : base(snapshotType, snapshotFields, selection)
        {
            this.EventType = AcceptableChangeType.ClearedInterimPlan;
        }

        protected override string GetChangeMessage()
        {
            // The result has the shape "CLEARED <snapshot name> from <selection description>",
            // built from the target fields and the selection option.
            return "CLEARED " + MSPApplicationUtilities.GetSnapshotName(this.SnapshotFields) + " from " + this.ForType.DescriptionAttr();
        }

        protected override SnapshotAction GetSnapshotAction()
        {
            return SnapshotAction.CLEARED;
        }
    }
}
