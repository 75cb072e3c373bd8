/*
 * Builds a spreadsheet row for a dependency whose type or lag changed, with the original and new
 * values side by side.
 */
namespace TalteRo.ChangeTracking
{
    using MSProjectUtilities;
    using OfficeOpenXml.Attributes;
    using CyraVik.Common.TextServices;
    using TalteRo.ChangeTracking.Tasks;

    public class ChangedDependencyExcelModel : TrackedDependencyExcelModel
    {
        /// <summary>
        /// These four columns set headers but no Order.
        /// </summary>
        [EpplusTableColumn(Header = "Original Dependency Type")]
        public string OriginalDependencyType { get; set; }

        [EpplusTableColumn(Header = "Original Lag")]
        public string OriginalLagString { get; set; }

        [EpplusTableColumn(Header = "New Dependency Type")]
        public string NewDependencyType { get; set; }

        [EpplusTableColumn(Header = "New Lag")]
        public string NewLagString { get; set; }

        /// <summary>
        /// The dependency's own tracking ID and the parent task's tracking ID go into separate
        /// columns. The types are turned into display text through DescriptionAttr, while the lag
        /// strings are copied as recorded. The direction comes from the caller rather than from the
        /// changed dependency.
        /// </summary>
        public static ChangedDependencyExcelModel FromChangedDependency(ChangedPrjDependency changedDependency, MSPDependencyDirection depCat, IEditablePrjTask parent)
        {
            return new ChangedDependencyExcelModel()
            {
                DependencyTrackingUniqueID = changedDependency.TrackingUniqueID,
                ParentTrackingUniqueID = parent.TrackingUniqueID,
                OriginalDependencyType = changedDependency.OriginalType.DescriptionAttr(),
                NewDependencyType = changedDependency.CurrentType.DescriptionAttr(),
                OriginalLagString = changedDependency.OriginalLagString,
                NewLagString = changedDependency.CurrentLagString,
                DependencyCategory = depCat,
                ChangeMessage = changedDependency.ChangeMessage,
                ChangeNumber = changedDependency.ChangeNumber,
            };
        }
    }
}
