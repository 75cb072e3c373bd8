/*
 * Describes one dated exception for a calendar, matched by CalendarID, with optional work hours.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_CalendarException
    {
        public string CalendarID { get; set; }
        public DateTime ExceptionDate { get; set; }
        public double? WorkHours { get; set; }


        /// <summary>
        /// Shows only the date, formatted by the current culture.
        /// </summary>
        public override string ToString()
        {
            return ExceptionDate.ToString();
        }
    }
}
