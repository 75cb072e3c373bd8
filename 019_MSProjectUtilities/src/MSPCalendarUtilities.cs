using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    /// <summary>
    /// MSP Calendar helper Utilities
    /// </summary>
    public static class MSPCalendarUtilities
    {
        /// <summary>
        /// For use with Project Task Calendars
        /// </summary>
        /// <returns>Returns the Work hours based on any "Date" with Task.Duration</returns>
        public static double GetCalendarExceptionDateWorkHours(System.DateTime dt, Calendar Cal)
        {
            // A day that is not working returns 0 without reading any shift.
            double _hours = 0;

            // Cal.Period(dt) is looked up again for each shift, so every shift reads the same date
            // from the calendar.
            if (Cal.Period(dt).Working)
            {
                _hours += GetShiftWorkHours(Cal.Period(dt).Shift1);
                _hours += GetShiftWorkHours(Cal.Period(dt).Shift2);
                _hours += GetShiftWorkHours(Cal.Period(dt).Shift3);
                _hours += GetShiftWorkHours(Cal.Period(dt).Shift4);
                _hours += GetShiftWorkHours(Cal.Period(dt).Shift5);
            }

            return _hours;
        }

        /// <summary>
        /// For use with Project Calendars
        /// </summary>
        /// <returns>Returns the number of hours in a standard calendar Shift</returns>
        public static double GetShiftWorkHours(Shift WorkDayShift)
        {
            System.DateTime Shift_start;
            System.DateTime Shift_end;
            double WorkHoursStart;

            // A shift whose Start or Finish reads "0" counts as unset and adds nothing, so empty
            // slots among Shift1 to Shift5 can be summed without checks.
            if (WorkDayShift.Start.ToString() != "0" && WorkDayShift.Finish.ToString() != "0")
            {
                // Parsing uses the current culture, so the time strings must be in a format that
                // culture accepts; anything else throws rather than returning 0.
                Shift_start = System.DateTime.Parse(WorkDayShift.Start.ToString());
                Shift_end = System.DateTime.Parse(WorkDayShift.Finish.ToString());

                // Both ends at midnight marks a round-the-clock shift, as the 24 hour calendar
                // below sets up, so it counts as a full 24 hours instead of the zero a plain
                // subtraction would give.
                if (Shift_start.Hour == 0 && Shift_end.Hour == 0)
                {
                    WorkHoursStart = 24;
                }
                else
                {
                    WorkHoursStart = Shift_end.Subtract(Shift_start).TotalHours;

                    // A shift ending at midnight parses to the start of the same day, so the
                    // subtraction comes out negative. For example, 16:00 to 0:00 gives -16, and 24
                    // - 16 = 8 hours.
                    if (Shift_end.Hour == 0 && Shift_start.Hour != 0)
                    {
                        WorkHoursStart = 24 - System.Math.Abs(WorkHoursStart);
                    }
                }
            }
            else
            {
                WorkHoursStart = 0.0;
            }

            return WorkHoursStart;
        }

        /// <summary>
        /// For use with Project Calendars
        /// </summary>
        /// <returns>Returns the number of minutes in a standard calendar Shift</returns>
        public static int GetShiftWorkMinutes(Shift WorkDayShift)
        {
            System.DateTime Shift_start;
            System.DateTime Shift_end;
            int WorkMinutesStart;

            if (WorkDayShift.Start.ToString() != "0" && WorkDayShift.Finish.ToString() != "0")
            {
                Shift_start = System.DateTime.Parse(WorkDayShift.Start.ToString());
                Shift_end = System.DateTime.Parse(WorkDayShift.Finish.ToString());

                // Same rule as the hours version: 0:00 to 0:00 is taken as a whole day of 1440
                // minutes.
                if (Shift_start.Hour == 0 && Shift_end.Hour == 0)
                {
                    WorkMinutesStart = 1440;
                }
                else
                {
                    // The cast drops any fraction of a minute.
                    WorkMinutesStart = (int)Shift_end.Subtract(Shift_start).TotalMinutes;

                    // For example, 16:00 to 0:00 gives -960 minutes, and 1440 - 960 = 480.
                    if (Shift_end.Hour == 0 && Shift_start.Hour != 0)
                    {
                        WorkMinutesStart = 1440 - System.Math.Abs(WorkMinutesStart);
                    }
                }
            }
            else
            {
                WorkMinutesStart = 0;
            }

            return WorkMinutesStart;
        }

        /// <summary>
        /// Gets the calendar for the Task,
        /// Or the Project itself by default
        /// </summary>
        /// <param name="prjTask"></param>
        /// <returns></returns>
        public static Calendar GetTaskCalendar(this Task prjTask)
        {
            // A null task gives a null calendar rather than an exception.
            if (prjTask == null)
            {
                return null;
            }
            else
            {
                Calendar targetTaskCal = null;
                var prjTaskProject = prjTask.ProjectObject();

                // With no owning project, the active project's calendar is used, and any failure
                // to reach it gives null.
                if (prjTaskProject == null)
                {
                    try
                    {
                        return prjTask.GetApplication().ActiveProject.Calendar;
                    }
                    catch
                    {
                        return null;
                    }
                }

                else
                {
                    // Elapsed durations run in continuous time, so they use the 24 hour calendar,
                    // falling back to the project calendar if that cannot be found or created.
                    if (prjTask.IsDurationElapsed())
                    {
                        targetTaskCal = MSPCalendarUtilities.Get24HourCalendar(prjTaskProject) ?? prjTaskProject.Calendar;
                    }
                    else
                    {
                        // "None" means the task has no calendar of its own. A name that is not
                        // among the base calendars also falls back to the project calendar.
                        if (prjTask.Calendar != "None" && CalendarExistsInProject(prjTaskProject, prjTask.Calendar, out Calendar foundTaskCalendar))
                        {
                            targetTaskCal = foundTaskCalendar;
                        }
                        else
                        {
                            targetTaskCal = prjTaskProject.Calendar;
                        }
                    }

                    return targetTaskCal;
                }
            }
        }

        /// <summary>
        /// Gets the total number of HOURS in the selected work day
        /// </summary>
        /// <param name="CalWeekDay"></param>
        /// <returns></returns>
        public static double GetWeekDayWorkHours(WeekDay CalWeekDay)
        {

            // A missing weekday counts as 0 hours, which keeps sums over a week from failing.
            if (CalWeekDay == null)
            {
                return 0;
            }
            else
            {
                double HRS = 0;

                HRS += GetShiftWorkHours(CalWeekDay.Shift1);
                HRS += GetShiftWorkHours(CalWeekDay.Shift2);
                HRS += GetShiftWorkHours(CalWeekDay.Shift3);
                HRS += GetShiftWorkHours(CalWeekDay.Shift4);
                HRS += GetShiftWorkHours(CalWeekDay.Shift5);

                return HRS;
            }
        }

        /// <summary>
        /// Gets the total number of HOURS in the selected work day
        /// </summary>
        /// <param name="Period"></param>
        /// <returns></returns>
        public static double GetPeriodWorkHours(Period Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                double HRS = 0;

                HRS += GetShiftWorkHours(Period.Shift1);
                HRS += GetShiftWorkHours(Period.Shift2);
                HRS += GetShiftWorkHours(Period.Shift3);
                HRS += GetShiftWorkHours(Period.Shift4);
                HRS += GetShiftWorkHours(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Gets the total number of HOURS in the selected work day
        /// </summary>
        /// <param name="Period"></param>
        /// <returns></returns>
        public static double GetPeriodWorkHours(WorkWeekDay Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                double HRS = 0;

                HRS += GetShiftWorkHours(Period.Shift1);
                HRS += GetShiftWorkHours(Period.Shift2);
                HRS += GetShiftWorkHours(Period.Shift3);
                HRS += GetShiftWorkHours(Period.Shift4);
                HRS += GetShiftWorkHours(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Same five-shift sum as the other overloads, here for a WeekDay.
        /// </summary>
        public static double GetPeriodWorkHours(WeekDay Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                double HRS = 0;

                HRS += GetShiftWorkHours(Period.Shift1);
                HRS += GetShiftWorkHours(Period.Shift2);
                HRS += GetShiftWorkHours(Period.Shift3);
                HRS += GetShiftWorkHours(Period.Shift4);
                HRS += GetShiftWorkHours(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Gets the total number of MINUTES in the selected work day
        /// </summary>
        /// <param name="Period"></param>
        /// <returns></returns>
        public static int GetPeriodWorkMinutes(Period Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                // This holds minutes despite its name. Five shifts top out at 5 × 1440 = 7200,
                // well within int.
                int HRS = 0;

                HRS += GetShiftWorkMinutes(Period.Shift1);
                HRS += GetShiftWorkMinutes(Period.Shift2);
                HRS += GetShiftWorkMinutes(Period.Shift3);
                HRS += GetShiftWorkMinutes(Period.Shift4);
                HRS += GetShiftWorkMinutes(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Gets the total number of MINUTES in the selected work day
        /// </summary>
        /// <param name="Period"></param>
        /// <returns></returns>
        public static int GetPeriodWorkMinutes(WorkWeekDay Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                int HRS = 0;

                HRS += GetShiftWorkMinutes(Period.Shift1);
                HRS += GetShiftWorkMinutes(Period.Shift2);
                HRS += GetShiftWorkMinutes(Period.Shift3);
                HRS += GetShiftWorkMinutes(Period.Shift4);
                HRS += GetShiftWorkMinutes(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Gets the total number of MINUTES in the selected work day
        /// </summary>
        /// <param name="Period"></param>
        /// <returns></returns>
        public static int GetPeriodWorkMinutes(WeekDay Period)
        {
            if (Period == null)
            {
                return 0;
            }
            else
            {
                int HRS = 0;

                HRS += GetShiftWorkMinutes(Period.Shift1);
                HRS += GetShiftWorkMinutes(Period.Shift2);
                HRS += GetShiftWorkMinutes(Period.Shift3);
                HRS += GetShiftWorkMinutes(Period.Shift4);
                HRS += GetShiftWorkMinutes(Period.Shift5);

                return HRS;
            }


        }

        /// <summary>
        /// Gets the total number of HOURS on the selected calendar date
        /// </summary>
        /// <param name="cal"></param>
        /// <param name="dt"></param>
        /// <returns></returns>
        public static double GetCalendarDateWorkHours(Calendar cal, System.DateTime dt)
        {
            if (cal != null)
            {
                try
                {
                    // An exception from the Period lookup, such as a date outside the calendar's
                    // range, gives 0 hours rather than an error.
                    return GetPeriodWorkHours(cal.Period(dt));
                }
                catch
                {
                    // Period does not exist
                    return 0;
                }
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Gets whether a calendar exists in the project
        /// </summary>
        /// <param name="prj"></param>
        /// <param name="calName"></param>
        /// <param name="foundCalendar"></param>
        /// <returns></returns>
        public static bool CalendarExistsInProject(Project prj, string calName, out Calendar foundCalendar)
        {
            bool retval = false;
            foundCalendar = null;
            try
            {
                // The match is exact and case-sensitive, and the first calendar with that name
                // wins.
                foreach (Calendar prjCal in prj.BaseCalendars)
                {
                    if (prjCal.Name == calName)
                    {
                        retval = true;
                        foundCalendar = prjCal;
                        break;
                    }
                }

            }
            catch
            {
                retval = false;
            }

            return retval;
        }

        /// <summary>
        /// Gets the 24 hour calendar, or if that doesn't exist then adds it to the project.
        /// If the creation fails due to permissions, gets the default "24 Hours calendar" or returns NULL
        /// </summary>
        /// <param name="prj"></param>
        /// <returns></returns>
        public static Calendar Get24HourCalendar(Project prj)
        {
            if (prj == null)
            {
                return null;
            }
            else
            {
                Calendar cal_24_hour = null;

                // The BaseCalendars indexer throws for a name that is not there, so a missing
                // calendar is caught here and treated as null.
                try
                {
                    cal_24_hour = prj.BaseCalendars["SSI 24 Hour"];
                }
                catch
                {
                    cal_24_hour = null;
                }

                // The calendar is created only when the lookup failed, so an existing calendar
                // keeps whatever shifts it already has.
                if (cal_24_hour == null)
                {
                    try
                    {
                        // BaseCalendarCreate returns nothing usable here, so the new calendar is
                        // fetched back by the same name before it is edited.
                        prj.Application.BaseCalendarCreate("SSI 24 Hour");
                        cal_24_hour = prj.BaseCalendars["SSI 24 Hour"];

                        // Every weekday is reduced to one shift from midnight to midnight, which
                        // GetShiftWorkHours counts as 24 hours.
                        foreach (WeekDay wday in cal_24_hour.WeekDays)
                        {
                            // Remove other shifts
                            wday.Shift2.Clear();
                            wday.Shift3.Clear();
                            wday.Shift4.Clear();
                            wday.Shift5.Clear();

                            // Set Shift 1 hours to start/finish at 0:00/0:00, "0" is interpreted as midnight in MSP
                            wday.Shift1.Start = "0:00";
                            wday.Shift1.Finish = "0:00";
                        }
                    }
                    catch
                    {
                        cal_24_hour = null;
                    }
                }

                if (cal_24_hour == null)
                {
                    try
                    {
                        // Get the default if permissions fail    
                        cal_24_hour = prj.BaseCalendars["24 Hours"];
                    }
                    catch
                    {
                        cal_24_hour = null;
                    }
                }

                // Null when neither calendar can be reached. Callers such as GetTaskCalendar must
                // handle that.
                return cal_24_hour;
            }
        }
    }
}
