/*
 * One exported row describing a single attempt to post a date to a task across projects: the
 * handoff code, the task's unique ID, name and project, the date and field written, and whether it
 * succeeded. The EpplusTableColumn attributes set each column's header and its position from 1 to
 * 7.
 */
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml.Attributes;
using CyraVik.Common.EPPlusExcelUtilities;
using System;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class SyncConnectionLog : IExcelExportable
    {
        [EpplusTableColumn(Header ="Handoff Code", Order =1)]
        public string HandoffCode { get; set;  }

        [EpplusTableColumn(Header = "Unique ID", Order = 2)]
        public int CpdUID { get; set;  }

        [EpplusTableColumn(Header = "Task Name", Order = 3)]
        public string CpdName { get; set; }

        [EpplusTableColumn(Header = "Task Project", Order = 4)]
        public string CpdProject { get; set;  }

        [EpplusTableColumn(Header = "Date Posted", Order = 5)]
        public DateTime DatePosted { get; set; }

        [EpplusTableColumn(Header = "Date Field", Order = 6)]
        public string DateFieldPostedTo { get; set; }

        [EpplusTableColumn(Header = "Success?", Order = 7)]
        public bool Success { get; set; }
    }
}
