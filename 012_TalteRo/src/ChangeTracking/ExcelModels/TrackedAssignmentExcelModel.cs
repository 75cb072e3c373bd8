/*
 * Flattens an acceptable assignment change into one Excel row with parent, resource and change
 * columns.
 */
using OfficeOpenXml.Attributes;
using TalteRo.ChangeTracking.Assignments;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public class TrackedAssignmentExcelModel : TrackedChildChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Resource Name", Order = 2)]
        public string ResourceName { get; set; }

        [EpplusTableColumn(Header = "Resource Unique ID", Order = 1)]
        public int ResourceUniqueID { get; set; }

        /// <summary>
        /// Parent must be set, because its TrackingUniqueID is read; the resource column shows the
        /// native resource ID.
        /// </summary>
        public static TrackedAssignmentExcelModel FromTrackedAssignment(AcceptableTrackedPrjAssignment trackedA)
        {
            var m =  new TrackedAssignmentExcelModel
            {
               ParentTrackingUniqueID = trackedA.Parent.TrackingUniqueID,
               ResourceName = trackedA.ResourceName,
               ResourceUniqueID = trackedA.ResourceNativeUniqueID,
               ChangeNumber = trackedA.ChangeNumber
            };

            // ChangeMessage stays null unless the assignment also implements
            // IAcceptableTrackedChange.
            if (trackedA is IAcceptableTrackedChange ac)
            {
                m.ChangeMessage = ac.ChangeMessage;
            }

            return m;
        }
    }
}
