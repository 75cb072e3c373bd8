/*
 * Exception naming the calendar whose data caused the failure.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class SPDCalendarDataException : Exception
    {
        public string CalendarName { get; }

        public SPDCalendarDataException(string calName)
        {
            CalendarName = calName;
        }
    }
}
