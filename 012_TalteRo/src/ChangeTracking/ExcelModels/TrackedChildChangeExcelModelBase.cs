/*
 * Adds a parent tracking ID column for rows that describe changes belonging to a parent.
 */
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public abstract class TrackedChildChangeExcelModelBase : TrackedChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Parent Tracking Unique ID")]
        public string ParentTrackingUniqueID { get; set; }
    }
}
