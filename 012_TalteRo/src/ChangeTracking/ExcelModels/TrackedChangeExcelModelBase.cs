/*
 * Shared Excel columns for every change row; orders 100 and 200 place message and number after the
 * subclass columns.
 */
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public abstract class TrackedChangeExcelModelBase
    {
        [EpplusTableColumn(Header = "Change Message", Order = 100)]
        public string ChangeMessage { get; set; }

        [EpplusTableColumn(Header = "Change Number", Order = 200)]
        public int ChangeNumber { get; set; }
    }
}
