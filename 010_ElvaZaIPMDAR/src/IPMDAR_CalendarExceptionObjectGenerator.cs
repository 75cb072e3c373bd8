using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Calendar = Microsoft.Office.Interop.MSProject.Calendar;
using Exception = Microsoft.Office.Interop.MSProject.Exception;

namespace ElvaZa.IPMDAR
{
    /// <summary>
    /// Generator used to create <see cref="IPMDAR_CalendarException"/> object.
    /// </summary>
    public class IPMDAR_CalendarExceptionObjectGenerator : I_IPMDAR_CalendarExceptionObjectGenerator
    {

        /// <summary>
        /// Represents the days of the week, toggle-able via flags.
        /// </summary>
        [Flags]
        private enum WeekDay
        {
            None = 0,
            Sunday = 1,
            Monday = 2,
            Tuesday = 4,
            Wednesday = 8,
            Thursday = 16,
            Friday = 32,
            Saturday = 64
        }

        public IPMDAR_CalendarExceptionObjectGenerator()
        { }

        /// <summary>
        /// Expands every exception of the calendar into one flat array of dated entries. The order
        /// follows the calendar's exception order, then date order within each exception.
        /// </summary>
        public IPMDAR_CalendarException[] CreateCalendarExceptionObjs(Calendar c)
        {
            var list = new List<IPMDAR_CalendarException>();
            foreach (Exception e in c.Exceptions)
            {
                list.AddRange(CreateCalendarExceptionObjs(e));
            }
            return list.ToArray();
        }

        private IPMDAR_CalendarException[] CreateCalendarExceptionObjs(Exception e)
        {
            var list = new List<IPMDAR_CalendarException>();
            // A null exception gives an empty array rather than failing the whole calendar.
            if (e == null) { return list.ToArray(); }
            switch (e.Type)
            {
                case PjExceptionType.pjYearlyMonthDay:
                    list = GetYearlyMonthDayExceptions(e);
                    break;
                case PjExceptionType.pjYearlyPositional:
                    list = GetYearlyPositionalExceptions(e);
                    break;
                case PjExceptionType.pjMonthlyMonthDay:
                    list = GetMonthlyMonthDayExceptions(e);
                    break;
                case PjExceptionType.pjMonthlyPositional:
                    list = GetMonthlyPositionalExceptions(e);
                    break;
                case PjExceptionType.pjWeekly:
                    list = GetWeeklyExceptions(e);
                    break;
                case PjExceptionType.pjDaily:
                // Day-count exceptions use the same every-Period-days stepping as daily ones.
                case PjExceptionType.pjDayCount:
                    list = GetDailyExceptions(e);
                    break;
                // Any other exception type adds no dates.
                default:
                    break;
            }

            return list.ToArray();
        }

        /// <summary>
        /// Calculates the date of the recurring daily exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetDailyExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());
            for (int i = 0; i < e.Occurrences; i++)
            {
                DateTime exceptionDate = DateTime.Parse(e.Start.ToString());
                // A Period of 0 is treated as every day, so occurrences do not all land on the
                // start date.
                int period = e.Period == 0 ? 1 : e.Period;
                exceptionDate = exceptionDate.AddDays(period * i);
                returnList.Add(CreateCalendarExceptionObj(e, exceptionDate));
            }
            return returnList;
        }

        /// <summary>
        /// Calculates the date of the recurring monthly positional exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetMonthlyPositionalExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());

            int exceptionMonth;
            int exceptionYear;
            GregorianCalendar gc = new GregorianCalendar();

            exceptionMonth = GetFirstExceptionMonth(e, start, gc);
            // A first month earlier than start's month means the first occurrence rolled into the
            // next year.
            if (exceptionMonth < start.Month)
            {
                exceptionYear = start.Year + 1;
            }
            else
            {
                exceptionYear = start.Year;
            }

            for (int i = 0; i < e.Occurrences; i++)
            {

                DateTime monthBasis = new DateTime(exceptionYear, exceptionMonth, 1);
                // Counts from the 1st of the first month so that AddMonths never clamps a day.
                // FindDay then picks the weekday in each month.
                monthBasis = monthBasis.AddMonths(i * e.Period);

                int day = FindDay(monthBasis.Year, monthBasis.Month, e.MonthItem, e.MonthPosition);
                DateTime exceptionDate = new DateTime(monthBasis.Year, monthBasis.Month, day);
                returnList.Add(CreateCalendarExceptionObj(e, exceptionDate));
            }
            return returnList;
        }

        /// <summary>
        /// Calculates the date of the recurring monthly monthday exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetMonthlyMonthDayExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());
            int nextMonth;
            int nextYear;
            // A start day past MonthDay means this month's occurrence is already gone, so counting
            // begins next month.
            if (start.Day <= e.MonthDay)
            {
                nextMonth = start.Month;
                nextYear = start.Year;
            }
            else
            {
                nextMonth = start.AddMonths(1).Month;
                nextYear = start.AddMonths(1).Year;
            }

            for (int i = 0; i < e.Occurrences; i++)
            {
                // Starts from the 1st, because AddMonths on a day-31 date would clamp into short
                // months and carry the smaller day on.
                DateTime exceptionDate = new DateTime(nextYear, nextMonth, 1);
                exceptionDate = exceptionDate.AddMonths(e.Period * i);

                //Special Condition checks to handle situations where there
                //are less than the monthy day on the exception on the month.
                //i.e., 31 day exceptions in Feb 28 day
                //30 day exceptions in Feb 28 or 29 day months
                //pretty logical to me, standardizes that the exception
                //always takes place on the last day of the month
                if (e.MonthDay == 31)
                {
                    exceptionDate = new DateTime(exceptionDate.Year, exceptionDate.Month, DateTime.DaysInMonth(exceptionDate.Year, exceptionDate.Month));
                }
                else if (e.MonthDay >= 29 && e.MonthDay < 31)
                {
                    // Only February is short of days 29 and 30; every other month has 30 days, so
                    // that day is used as is.
                    if (exceptionDate.Month == 2)
                    {
                        exceptionDate = new DateTime(exceptionDate.Year, exceptionDate.Month, DateTime.DaysInMonth(exceptionDate.Year, exceptionDate.Month));
                    }
                    else
                    {
                        exceptionDate = new DateTime(exceptionDate.Year, exceptionDate.Month, e.MonthDay);
                    }
                }
                else
                {
                    exceptionDate = new DateTime(exceptionDate.Year, exceptionDate.Month, e.MonthDay);
                }
                returnList.Add(CreateCalendarExceptionObj(e, exceptionDate));
            }
            return returnList;
        }

        /// <summary>
        /// Calculates the date of the recurring yearly positional exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetYearlyPositionalExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());
            GregorianCalendar gc = new GregorianCalendar();
            int exceptionYear = GetFirstExceptionYear(e, start, gc);
            for (int i = 0; i < e.Occurrences; i++)
            {
                int year = exceptionYear + i;
                int month = (int)e.Month;
                int day = FindDay(year, month, e.MonthItem, e.MonthPosition);
                DateTime exceptionDate = new DateTime(year, month, day);
                returnList.Add(CreateCalendarExceptionObj(e, exceptionDate));
            }

            return returnList;
        }

        /// <summary>
        /// Calculates the date of the recurring yearly monthday exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetYearlyMonthDayExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());
            int nextYear = start.Year;
            if (start.Month < (int)e.Month)
            {
                nextYear = start.Year;
            }
            else if (start.Month == (int)e.Month)
            {
                // In the exception's own month, a start on or before MonthDay keeps this year; a
                // later start moves to next year.
                if (start.Day <= e.MonthDay)
                {
                    nextYear = start.Year;
                }
                else
                {
                    nextYear = start.Year + 1;
                }
            }
            else
            {
                nextYear = start.Year + 1;
            }
            for (int i = 0; i < e.Occurrences; i++)
            {
                // Steps one year at a time. Period is not used here.
                // A day past the month's end, such as February 29, uses the month's last day.
                DateTime exceptionDate = new DateTime(nextYear + i, (int)e.Month, Math.Min(e.MonthDay, DateTime.DaysInMonth(nextYear + i, (int)e.Month)));
                returnList.Add(CreateCalendarExceptionObj(e, exceptionDate));
            }

            return returnList;

        }

        /// <summary>
        /// Calculates the date of the recurring weekly exceptions
        /// </summary>
        /// <param name="e">Source <see cref="Exception"/> for the date of the exception
        /// The recurring days are calculated</param>
        /// <returns>ICollection of IPMDAR_CalendarException objects</returns>
        private List<IPMDAR_CalendarException> GetWeeklyExceptions(Exception e)
        {
            var returnList = new List<IPMDAR_CalendarException>();
            DateTime start = DateTime.Parse(e.Start.ToString());
            List<WeekDay> selectedWeekDays = GetSelectedDays(e.DaysOfWeek);
            DateTime weekHasBegun = start;
            //See MSScheduling API Specification (pg 24) - StartWeekOn,
            //MSProject exposes this as a setting, declares the first day of the work week.
            Application msp = e.Parent.GetApplication();
            // The loop below steps whole weeks from a week boundary, so the pattern lines up with
            // Project's weeks and not with the start date's weekday.
            if ((int)start.DayOfWeek != (int)msp.StartWeekOn - 1)
            {
                // Moves back to the first day of the week as set in Project. StartWeekOn counts
                // from 1 for Sunday while DayOfWeek counts from 0, hence the minus one. If the
                // week starts Monday and start is a Sunday, this moves back six days to the Monday
                // before start; the day >= start check below only drops days before start.
                weekHasBegun = start.AddDays(-(((int)start.DayOfWeek - ((int)msp.StartWeekOn - 1) + 7) % 7));
            }
            int totalOccurrencesReturned = 0;
            int period = 0;
            while (totalOccurrencesReturned < e.Occurrences)
            {
                // Every pass moves Period weeks on from the aligned week. With Period 2 and five
                // occurrences on Mon and Wed, passes 0, 1 and 2 give weeks 0, 2 and 4.
                DateTime week = weekHasBegun.AddDays(7 * (period * e.Period));
                for (int j = 0; j < 7; j++)
                {
                    DateTime day = week.AddDays(j);
                    WeekDay weekDay = DayOfWeekToWeekDays(day.DayOfWeek);
                    // Days of the first week before the start date fall inside the aligned week
                    // but must not count as occurrences.
                    if (selectedWeekDays.Contains(weekDay) && day >= start)
                    {
                        totalOccurrencesReturned++;
                        // Stops partway through a week once the count is reached. The outer while
                        // then ends because the count is no longer below Occurrences. If no day is
                        // selected, the count never grows and the while never ends.
                        if (totalOccurrencesReturned > e.Occurrences)
                        {
                            break;
                        }
                        else
                        {
                            returnList.Add(CreateCalendarExceptionObj(e, day));
                        }
                    }

                }
                period++;
            }
            return returnList;
        }

        private WeekDay DayOfWeekToWeekDays(DayOfWeek doW)
        {
            switch (doW)
            {
                case DayOfWeek.Sunday:
                    return WeekDay.Sunday;
                case DayOfWeek.Monday:
                    return WeekDay.Monday;
                case DayOfWeek.Tuesday:
                    return WeekDay.Tuesday;
                case DayOfWeek.Wednesday:
                    return WeekDay.Wednesday;
                case DayOfWeek.Thursday:
                    return WeekDay.Thursday;
                case DayOfWeek.Friday:
                    return WeekDay.Friday;
                case DayOfWeek.Saturday:
                    return WeekDay.Saturday;
                default:
                    return WeekDay.None;
            }
        }

        private int GetFirstExceptionYear(Exception e, DateTime eStart, GregorianCalendar gc)
        {
            int result;
            if (eStart.Month < (int)e.Month)
            {
                result = eStart.Year;
            }
            else if (eStart.Month == (int)e.Month)
            {
                int weekOfMonth = GetWeekOfMonthDateIsIn(gc, eStart);
                // MonthPosition is compared as 0-based (pjFirst + 1 == week 1). Calendar rows do
                // not match occurrence positions, so each branch lets the day check decide.
                if (weekOfMonth < (int)e.MonthPosition + 1)
                {
                    // When start is in the last calendar row of the month, a pjLast rule may still
                    // fall in this month, so the day check decides. The numeric position is not
                    // enough here.
                    if (GetNumberOfWeeksInMonth(gc, eStart.Year, eStart.Month) == weekOfMonth && e.MonthPosition == PjExceptionPosition.pjLast)
                    {
                        result = GetFirstExceptionYearByLookingAtWeekday(e, eStart);
                    }
                    else
                    {
                        result = GetFirstExceptionYearByLookingAtWeekday(e, eStart);
                    }
                }
                else if (weekOfMonth == (int)e.MonthPosition + 1)
                {
                    result = GetFirstExceptionYearByLookingAtWeekday(e, eStart);
                }
                else
                {
                    result = GetFirstExceptionYearByLookingAtWeekday(e, eStart);
                }
            }
            else
            {
                result = eStart.Year + 1;
            }
            return result;
        }

        private int GetFirstExceptionYearByLookingAtWeekday(Exception e, DateTime eStart)
        {
            int result;
            // The target date in start's month is still to come this year when it falls on or
            // after start; an earlier one has already passed.
            if (FindDay(eStart.Year, eStart.Month, e.MonthItem, e.MonthPosition) >= eStart.Day)
            {
                result = eStart.Year;
            }
            else
            {
                result = eStart.Year + 1;
            }
            return result;
        }

        private int GetFirstExceptionMonth(Exception e, DateTime eStart, GregorianCalendar gc)
        {
            int result;
            int weekOfMonth = GetWeekOfMonthDateIsIn(gc, eStart);
            if (weekOfMonth < (int)e.MonthPosition + 1)
            {
                if (GetNumberOfWeeksInMonth(gc, eStart.Year, eStart.Month) == weekOfMonth && e.MonthPosition == PjExceptionPosition.pjLast)
                {
                    result = GetFirstExceptionMonthByLookingAtWeekday(e, eStart);
                }
                else
                {
                    result = GetFirstExceptionMonthByLookingAtWeekday(e, eStart);
                }
            }
            else if (weekOfMonth == (int)e.MonthPosition + 1)
            {
                result = GetFirstExceptionMonthByLookingAtWeekday(e, eStart);
            }
            else
            {
                System.DayOfWeek dow = PjExceptionItemToDayOfWeek(e.MonthItem);
                int weekdayCount = CountDaysOfWeekInMonth(eStart.Year, eStart.Month, dow);
                // Start's row is past the position, but when the position equals the number of
                // times that weekday occurs in the month, it may be the last occurrence and still
                // ahead. The day check then decides.
                if ((int)e.MonthPosition + 1 == weekdayCount)
                {
                    result = GetFirstExceptionMonthByLookingAtWeekday(e, eStart);
                }
                else
                {
                    // Otherwise the day check decides as well, since calendar rows do not match
                    // occurrence positions.
                    result = GetFirstExceptionMonthByLookingAtWeekday(e, eStart);
                }
            }
            return result;
        }

        private int CountDaysOfWeekInMonth(int year, int month, DayOfWeek dayOfWeek)
        {
            DateTime firstOfMonth = new DateTime(year, month, 1);
            int daysInMonth = DateTime.DaysInMonth(year, month);
            int occurrences = 0;
            for (int i = 1; i <= daysInMonth; i++)
            {
                DateTime dt = new DateTime(year, month, i);
                if (dt.DayOfWeek == dayOfWeek)
                {
                    occurrences++;
                }
            }
            return occurrences;
        }
        private int GetFirstExceptionMonthByLookingAtWeekday(Exception e, DateTime eStart)
        {
            int result;
            if (FindDay(eStart.Year, eStart.Month, e.MonthItem, e.MonthPosition) >= eStart.Day)
            {
                result = eStart.Month;
            }
            else
            {
                result = eStart.AddMonths(e.Period).Month;
            }
            return result;
        }

        private int GetWeekOfMonthDateIsIn(System.Globalization.Calendar cal, DateTime dt)
        {
            // Week-of-month is the Sunday-based week-of-year of the date minus that of the 1st,
            // plus one, so it counts calendar rows rather than occurrences of a weekday. For
            // example, if the 1st is a Saturday, the 2nd (a Sunday) is already in week 2.
            return cal.GetWeekOfYear(dt, CalendarWeekRule.FirstDay, DayOfWeek.Sunday) - cal.GetWeekOfYear(new DateTime(dt.Year, dt.Month, 1), CalendarWeekRule.FirstDay, DayOfWeek.Sunday) + 1;
        }

        private int GetNumberOfWeeksInMonth(System.Globalization.Calendar cal, int year, int month)
        {
            DateTime firstOfMonth = new DateTime(year, month, 1);
            DateTime endOfMonth = firstOfMonth.AddMonths(1).AddDays(-1);
            return GetWeekOfMonthDateIsIn(cal, endOfMonth);
        }

        private int FindDay(int year, int month, PjExceptionItem dayOfWeek, PjExceptionPosition dayPosition)
        {
            System.DayOfWeek doW = PjExceptionItemToDayOfWeek(dayOfWeek);
            var weekdayDates = new List<DateTime>();

            DateTime dt = new DateTime(year, month, 1);
            // Finds the first date in the month that falls on the wanted weekday. If the 1st is a
            // Thursday and the target is Tuesday, diff is -2, and adding 7 gives the 6th.
            int diff = (int)doW - (int)dt.DayOfWeek;
            dt = dt.AddDays(diff);
            if (diff < 0)
            {
                dt = dt.AddDays(7);
            }
            weekdayDates.Add(dt);
            DateTime nextDate = dt;

            //Populate the list with dates for each week of the month
            do
            {
                nextDate = nextDate.AddDays(7);
                if (nextDate.Month == month)
                {
                    weekdayDates.Add(nextDate);
                }
            }
            while (nextDate.Month == month);

            //Choose the date to return based on user selection
            switch (dayPosition)
            {
                case PjExceptionPosition.pjFirst:
                    return weekdayDates[0].Day;
                case PjExceptionPosition.pjSecond:
                    return weekdayDates[1].Day;
                case PjExceptionPosition.pjThird:
                    return weekdayDates[2].Day;
                case PjExceptionPosition.pjFourth:
                    return weekdayDates[3].Day;
                case PjExceptionPosition.pjLast:
                    // pjLast takes the fifth occurrence if there is one, otherwise the fourth.
                    return weekdayDates.Last().Day;
                default:
                    return 0;
            }
        }

        private DayOfWeek PjExceptionItemToDayOfWeek(PjExceptionItem exceptionItem)
        {
            switch (exceptionItem)
            {
                case PjExceptionItem.pjItemSunday:
                    return DayOfWeek.Sunday;
                case PjExceptionItem.pjItemMonday:
                    return DayOfWeek.Monday;
                case PjExceptionItem.pjItemTuesday:
                    return DayOfWeek.Tuesday;
                case PjExceptionItem.pjItemWednesday:
                    return DayOfWeek.Wednesday;
                case PjExceptionItem.pjItemThursday:
                    return DayOfWeek.Thursday;
                case PjExceptionItem.pjItemFriday:
                    return DayOfWeek.Friday;
                case PjExceptionItem.pjItemSaturday:
                    return DayOfWeek.Saturday;
                default:
                    // Unknown items fall back to Sunday.
                    return DayOfWeek.Sunday;
            }
        }

        /// <summary>
        /// Interpets the DaysOfWeek, returning each of the days currently selected by adding
        /// them to a list.
        /// </summary>
        /// <param name="selectedDaysSum">Generally exception.DaysOfWeek property</param>
        /// <returns></returns>
        private List<WeekDay> GetSelectedDays(int selectedDaysSum)
        {
            var returnList = new List<WeekDay>();
            // DaysOfWeek is read as a sum of the bit values in WeekDay, Sunday = 1 through
            // Saturday = 64. For example, 42 gives Mon, Wed and Fri.
            WeekDay selected = (WeekDay)selectedDaysSum;
            foreach (WeekDay d in Enum.GetValues(typeof(WeekDay)))
            {
                // None is 0, and HasFlag(0) is always true, so it would otherwise always be added.
                if (d == WeekDay.None) { continue; }
                if (selected.HasFlag(d))
                {
                    returnList.Add(d);
                }
            }
            return returnList;
        }


        /// <summary>
        /// Creates the IPMDAR_CalendarException obj.
        /// </summary>
        /// <param name="e">Exception used to create new exception.</param>
        /// <param name="exceptionDate">Specific date of the exception being created.</param>
        /// <returns></returns>
        private IPMDAR_CalendarException CreateCalendarExceptionObj(Exception e, DateTime exceptionDate)
        {
            IPMDAR_CalendarException ce = null;
            ce = new IPMDAR_CalendarException()
            {
                CalendarID = e.Parent.Guid,
                ExceptionDate = exceptionDate,
                WorkHours = e.Parent.DayWorkHours(exceptionDate)
            };
            // A day with zero work hours is given null hours, so non-working days carry no hours
            // value.
            if (ce.WorkHours == 0) { ce.WorkHours = null; }

            return ce;
        }

    }
}
