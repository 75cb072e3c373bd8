/*
 * Row model for a dependency change. It names the linked task's tracking ID and the dependency
 * direction next to the parent task's ID.
 */
namespace TalteRo.ChangeTracking
{
    using MSProjectUtilities;
    using OfficeOpenXml.Attributes;
    using TalteRo.ChangeTracking.ExcelModels;
    using TalteRo.ChangeTracking.Tasks;

    public class TrackedDependencyExcelModel : TrackedChildChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Dependency Task Tracking Unique ID")]
        public string DependencyTrackingUniqueID { get; set; }

        [EpplusTableColumn(Header = "Dependency Direction")]
        public MSPDependencyDirection DependencyCategory { get; set; }

        /// <summary>
        /// Fills only the shared columns: the dependency's tracking ID, the parent's tracking ID,
        /// the direction given by the caller, and the change message and number.
        /// </summary>
        public static TrackedDependencyExcelModel FromTrackedDependency(ITrackedPrjDependency trackedDep, MSPDependencyDirection depCat, IEditablePrjTask parent)
        {
            return new TrackedDependencyExcelModel()
            {
                DependencyTrackingUniqueID = trackedDep.TrackingUniqueID,
                ParentTrackingUniqueID = parent.TrackingUniqueID,
                DependencyCategory = depCat,
                ChangeMessage = trackedDep.ChangeMessage,
                ChangeNumber = trackedDep.ChangeNumber,
            };
        }
    }

}
