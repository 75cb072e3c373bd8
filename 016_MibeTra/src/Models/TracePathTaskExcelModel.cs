/*
 * Row shape for exporting trace path tasks to an Excel table through EPPlus attributes. Order
 * fixes the column sequence from 1 to 9, and Header sets the column title where one is given.
 */
using OfficeOpenXml.Attributes;
using System;

namespace MibeTra.Models
{
    public class TracePathTaskExcelModel
    {
        [EpplusTableColumn(Header ="Focus Task Name", Order =1)]
        public string FocusTaskName { get; set; }

        [EpplusTableColumn(Header = "Focus Task UID", Order = 2)]
        public int FocusTaskUID { get; set; }

        [EpplusTableColumn(Header = "Task Name", Order = 3)]
        public string TaskName { get; set; }

        [EpplusTableColumn(Header = "Unique ID", Order = 4)]
        public int UniqueID { get; set; }

        /// <summary>
        /// Start and Finish give no Header, so their titles are left to EPPlus.
        /// </summary>
        [EpplusTableColumn(Order = 5)]
        public DateTime Start { get; set; }

        [EpplusTableColumn(Order = 6)]
        public DateTime Finish { get; set; }

        [EpplusTableColumn(Header ="Driving Slack", Order = 7)]
        public double DrivingSlackValue { get; set; }

        /// <summary>
        /// Declared as object, so each row may carry a value of any type here.
        /// </summary>
        [EpplusTableColumn(Header = "Drag", Order = 8)]
        public object DragValue { get; set; }

        [EpplusTableColumn(Header = "Trace Log Value", Order = 9)]
        public string TraceLogValue { get; set; }
    }
}
