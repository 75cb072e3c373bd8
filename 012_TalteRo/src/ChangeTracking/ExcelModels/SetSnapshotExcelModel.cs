/*
 * Builds a table row for a recorded copy into interim plan fields, naming both the source fields
 * it copied from and the target snapshot fields.
 */
using TalteRo.ChangeTracking.Snapshots;
using MSProjectUtilities;
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public class SetSnapshotExcelModel : TrackedSnapshotExcelModel
    {
        [EpplusTableColumn(Header = "Copied From", Order = 1)]
        public string Copy { get; set; }

        public static SetSnapshotExcelModel FromTrackedSetSnapshot(TrackedSetInterimPlan trackedSetSnapshot)
        {
            SetSnapshotExcelModel model = new SetSnapshotExcelModel()
            {
                SnapshotFields = MSPApplicationUtilities.GetSnapshotName(trackedSetSnapshot.SnapshotFields),
                Timestamp = trackedSetSnapshot.Timestamp,
                Copy = MSPApplicationUtilities.GetSnapshotName(trackedSetSnapshot.Copy),
                ChangeNumber = trackedSetSnapshot.ChangeNumber
            };
            // The affected-task columns are filled by the inherited helper from the tracked
            // snapshot itself, after the initializer has set the other columns.
            model.SetTasksAffected(trackedSetSnapshot);

            return model;
        }
    }
}
