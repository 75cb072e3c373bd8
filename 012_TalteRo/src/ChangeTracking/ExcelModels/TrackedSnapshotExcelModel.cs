/*
 * Turns a tracked snapshot into an Excel row that names the snapshotted fields, when the snapshot
 * was taken and which tasks it covered.
 */
using MSProjectUtilities;
using OfficeOpenXml.Attributes;
using TalteRo.ChangeTracking.Snapshots;
using System;
using System.Linq;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public class TrackedSnapshotExcelModel : TrackedChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Snapshot Fields", Order = 2)]
        public string SnapshotFields { get; set; }

        [EpplusTableColumn(Order = 3)]
        public DateTime Timestamp { get; set; }

        [EpplusTableColumn(Header = "Tasks Affected", Order = 4)]
        public string TasksAffected { get; set; }

        /// <summary>
        /// SetTasksAffected runs after the initializer and decides the final TasksAffected value.
        /// </summary>
        public static TrackedSnapshotExcelModel FromTrackedSnapshot(ITrackedSnapshot trackedSnapshot) 
        {
            var m = new TrackedSnapshotExcelModel
            {
                SnapshotFields = MSPApplicationUtilities.GetSnapshotName(trackedSnapshot.SnapshotFields),
                Timestamp = trackedSnapshot.Timestamp,
                TasksAffected = string.Join(",", trackedSnapshot.TrackingUniqueIDsSnapshotted),
                ChangeNumber = trackedSnapshot.ChangeNumber
            };

            m.SetTasksAffected(trackedSnapshot);

            return m;
        }

        /// <summary>
        /// A snapshot for MSPSelectionOption.AllTasks shows "All Tasks". Any other snapshot joins
        /// the tracking IDs with commas, so T1 and T7 become "T1,T7" and an empty set becomes an
        /// empty string.
        /// </summary>
        protected void SetTasksAffected(ITrackedSnapshot trackedSnapshot)
        {
            if (trackedSnapshot.ForType == MSPSelectionOption.AllTasks)
            {
                this.TasksAffected = "All Tasks";
            }
            else
            {
                this.TasksAffected = string.Join(",", trackedSnapshot.TrackingUniqueIDsSnapshotted);
            }
        }
    }
}
