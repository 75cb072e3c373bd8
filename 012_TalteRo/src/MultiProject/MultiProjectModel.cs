/*
 * Row types for Excel export. EPPlus column attributes fix each property's header and column
 * order, with one type for links that were found and one for handoff tasks missing a partner.
 */
using CyraVik.Common.EPPlusExcelUtilities;
using OfficeOpenXml.Attributes;

namespace TalteRo.MultiProject
{
    public class FoundLinkLog : IExcelExportable
    {
        [EpplusTableColumn(Header = "Handoff Code", Order = 1)]
        public string HandoffCode { get; set; }

        [EpplusTableColumn(Header = "Predecessor UID", Order = 2)]
        public int FromUID { get; set; }

        [EpplusTableColumn(Header = "Predecessor Name", Order = 3)]
        public string FromName { get; set; }

        [EpplusTableColumn(Header = "Successor UID", Order = 4)]
        public int ToUID { get; set; }

        [EpplusTableColumn(Header = "Successor Name", Order = 5)]
        public string ToName { get; set; }

        /// <summary>
        /// Success and Message set no Header and take columns six and seven after the five named
        /// columns.
        /// </summary>
        [EpplusTableColumn(Order = 6)]
        public bool Success { get; set; }

        [EpplusTableColumn(Order = 7)]
        public string Message { get; set; }
    }

    public class MissingLinkLog : IExcelExportable
    {
        [EpplusTableColumn(Header = "Handoff Code", Order = 1)]
        public string HandoffCode { get; set; }

        [EpplusTableColumn(Header = "Task Unique ID", Order = 2)]
        public int HandoffUID { get; set; }

        [EpplusTableColumn(Header = "Error Message", Order = 3)]
        public string ErrorMessage { get; set; }
    }
    
}
