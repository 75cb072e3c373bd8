/*
 * Flattens an acceptable task change into one Excel row with its tracking and native IDs.
 */
using OfficeOpenXml.Attributes;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public class TrackedTaskExcelModel : TrackedChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Native Unique ID", Order = 2)]
        public int NativeUniqueID { get; set; }

        /// <summary>
        /// Order 1 places the tracking ID before the native ID column.
        /// </summary>
        [EpplusTableColumn(Header = "Tracking Unique ID", Order = 1)]
        public string TrackingUniqueID { get; set; }

        public static TrackedTaskExcelModel FromTrackedTask(AcceptableTrackedPrjTask trackedT)
        {
            var m = new TrackedTaskExcelModel
            {
               NativeUniqueID = trackedT.NativeUniqueID,
               TrackingUniqueID = trackedT.TrackingUniqueID,
               ChangeNumber = trackedT.ChangeNumber
            };

            // ChangeMessage stays null unless the task also implements IAcceptableTrackedChange.
            if (trackedT is IAcceptableTrackedChange ac)
            {
                m.ChangeMessage = ac.ChangeMessage;
            }

            return m;
        }
    }
}
