/*
 * Describes a recorded baseline or interim plan action, with its fields, its scope, its time and
 * the tasks involved by tracking ID.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Snapshots
{
    public interface ITrackedSnapshot : IAcceptableTrackedChange
    {
        MSPSelectionOption ForType { get; }

        PjSaveBaselineTo SnapshotFields { get; }

        SnapshotType SnapshotType { get; }

        SnapshotAction SnapshotAction { get; }

        DateTime Timestamp { get; }

        /// <summary>
        /// Tracking IDs are kept as strings in sets, so each task appears at most once in either
        /// set.
        /// </summary>
        HashSet<string> TrackingUniqueIDsSnapshotted { get; set; }
        HashSet<string> TrackingUniqueIDsToSnapshot { get; set; }

        void SetTrackingUniqueIdsSnapshotted(PjField trackingUniqueIDField, Microsoft.Office.Interop.MSProject.Tasks tsks);
    }
}
