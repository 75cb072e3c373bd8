/*
 * Extension methods that read work time from MS Project interop calendar objects, mostly by
 * delegating to MSPCalendarUtilities. The task-based overloads check the task first and return a
 * fixed full day for elapsed-duration tasks. Otherwise they measure the calendar period that runs
 * from the task's start to its finish. The calendar-only overloads take the first working weekday
 * the calendar yields as the length of a day.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using MSP = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public static class MSPCalendarExtensions
    {
        public static MSP.Application GetApplication(this MSP.Calendar pjThing)
        {
            // Any exception from reading the object's Application property is swallowed. In that
            // case, or when the property is null, the shared application from
            // MSPApplicationUtilities is used instead.
            MSP.Application a = null;
            try { a = pjThing.Application; }
            catch (System.Exception exA) {  }

            if (a == null)
            {
                a = MSPApplicationUtilities.GetMSPProjectApplication();
            }

            return a;
        }

        public static double WorkHours(this MSP.Period p) => MSPCalendarUtilities.GetPeriodWorkHours(p);
        public static double WorkHours(this MSP.WorkWeekDay p) => MSPCalendarUtilities.GetPeriodWorkHours(p);
        public static double WorkHours(this MSP.WeekDay p) => MSPCalendarUtilities.GetPeriodWorkHours(p);

        public static int WorkMinutes(this MSP.Period p) => MSPCalendarUtilities.GetPeriodWorkMinutes(p);
        public static int WorkMinutes(this MSP.WorkWeekDay p) => MSPCalendarUtilities.GetPeriodWorkMinutes(p);
        public static int WorkMinutes(this MSP.WeekDay p) => MSPCalendarUtilities.GetPeriodWorkMinutes(p);

        public static double HoursPerDay(this MSP.Calendar cal, MSP.Task t)
        {
            if (t == null) { return 0; }
            // Elapsed durations run around the clock, so a day is 24 hours. This check comes
            // before the calendar null check, so an elapsed task with a null calendar still gets
            // 24 rather than 0.
            if (t.IsDurationElapsed()) { return 24; }

            if (cal == null) { return 0; }
            else 
            { 
                // The period spans the whole task from start to finish, so its work hours are
                // measured over that entire range.
                return ((MSP.Period)cal.Period(t.Start, t.Finish)).WorkHours(); 
            }
        }
        public static int MinutesPerDay(this MSP.Calendar cal, MSP.Task t)
        {
            if (t == null) { return 0; }
            if (t.IsDurationElapsed()) { return 1440; }

            if (cal == null) { return 0; }
            else
            {
                return ((MSP.Period)cal.Period(t.Start, t.Finish)).WorkMinutes();
            }
        }

        /// <summary>
        /// Only work weeks with Start on or after the task start and Finish on or after the task
        /// finish count. Within each such week, the first working day's minutes are taken. The
        /// break leaves only the inner loop, so a later matching week overwrites an earlier one.
        /// The result is 0 when there are no work weeks or no working day.
        /// </summary>
        private static int GetWorkWeekMinutes(MSP.Calendar cal, MSP.Task t)
        {
            int ret = 0;
            if (cal.WorkWeeks.Count > 0)
            {
                foreach (WorkWeek ww in cal.WorkWeeks)
                {
                    if (ww.Start >= t.Start && ww.Finish >= t.Finish)
                    {
                        foreach (MSP.WorkWeekDay wwd in ww.WeekDays)
                        {
                            if (wwd.Working)
                            {
                                ret = wwd.WorkMinutes();
                                break;
                            }
                        }
                    }
                }
            }
            return ret;
        }

        public static int MinutesPerDay(this MSP.Calendar cal)
        {
            int ret = 0;
            if (cal != null)
            {
                // The first working day in enumeration order decides the result. For example, a
                // non-working Sunday followed by an 8-hour Monday gives 480, and a calendar with
                // no working days gives 0.
                foreach (MSP.WeekDay w in cal.WeekDays)
                {
                    if (w.Working)
                    {
                        ret = w.WorkMinutes();
                        break;
                    }
                }
            }
            return ret;
        }
        public static double HoursPerDay(this MSP.Calendar cal)
        {
            double ret = 0.0;
            if (cal != null)
            {
                foreach (MSP.WeekDay w in cal.WeekDays)
                {
                    if (w.Working)
                    {
                        ret = w.WorkHours();
                        break;
                    }
                }
            }
            return ret;

        }
        public static double DayWorkHours(this MSP.Calendar cal, DateTime dt) => MSPCalendarUtilities.GetCalendarDateWorkHours(cal, dt);
        public static double WorkHours(this MSP.Exception e)
        {
            if (e == null) { return 0; }

            // An exception's hours are the sum of its five shifts.
            return 0
                + MSPCalendarUtilities.GetShiftWorkHours(e.Shift1)
                + MSPCalendarUtilities.GetShiftWorkHours(e.Shift2)
                + MSPCalendarUtilities.GetShiftWorkHours(e.Shift3)
                + MSPCalendarUtilities.GetShiftWorkHours(e.Shift4)
                + MSPCalendarUtilities.GetShiftWorkHours(e.Shift5);
        }
    }
}
