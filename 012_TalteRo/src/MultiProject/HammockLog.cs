/*
 * Defines one row of a hammock report. Its EpplusTableColumn attributes set the header text and
 * column order that EPPlus uses when it writes a list of these objects as an Excel table.
 */
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class HammockLog
    {
        [EpplusTableColumn(Header = "Summary Code", Order = 1)]
        public string Code { get; set; }

        [EpplusTableColumn(Header = "Task UID", Order = 2)]
        public int UniqueID { get; set; }

        [EpplusTableColumn(Header = "Task Name", Order = 3)]
        public string Name { get; set; }

        [EpplusTableColumn(Header = "Task Project", Order = 4)]
        public string Project { get; set; }

        [EpplusTableColumn(Header = "Fields Posted To", Order = 5)]
        public string DateFields { get; set; }

        [EpplusTableColumn(Header = "Dates Set", Order = 6)]
        public bool DatesSet { get; set; }
    }
}
