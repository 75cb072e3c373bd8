/*
 * Converts Microsoft Project durations between integer minute counts and unit values, and between
 * minutes and text such as "2.5h" or "3 ed?". Working-time units scale by the Project argument's
 * HoursPerDay, HoursPerWeek and DaysPerMonth. Elapsed units use fixed 24-hour days, 7-day weeks
 * and 30-day months. Parsing runs through ConvertDurationStringToDurationMinutes, which splits the
 * number from its suffix, picks the unit with GetDurationUnitType or GetDefaultDurationType, and
 * multiplies through the PjUnit overload of ConvertPrjDurationToMinutes. Formatting runs through
 * ConvertDurationMinutesToDurationString, which divides through the MSPDurationType overload of
 * ConvertMinutesToPrjDuration and appends a label from GetPrjTimeDisplayLabel. Nothing is stored
 * between calls.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using System.Text.RegularExpressions;
using System.Globalization;

namespace MSProjectUtilities
{
    /// <summary>
    /// Every member reads calendar settings from the Project passed in at call time. The same
    /// minute count therefore converts differently for projects with different hours per day, week
    /// or month.
    /// </summary>
    public static class MSPDurationUtilities
    {
        /// <summary>
        /// Converts a minute count into the given unit and returns a fractional value. Working-time
        /// units divide by the project's minutes per day, week or month. With elapsedDuration set,
        /// they divide by calendar constants instead. Example: 960 minutes as Days with HoursPerDay
        /// 8 gives 960 / 480 = 2, but elapsed it gives 960 / 1440 ≈ 0.667. An unknown type returns
        /// the minutes unchanged.
        /// </summary>
        public static double ConvertMinutesToPrjDuration(int totalMinutes, MSPDurationType durType, Project pj, bool elapsedDuration = false)
        {
            switch (durType)
            {
                case MSPDurationType.Minutes:
                    return totalMinutes;
                case MSPDurationType.Hours:
                    // Hours is the only case in this overload that is rounded, to two decimals.
                    // For example, 100 minutes gives 1.67 rather than 1.666…, while days, weeks,
                    // months and years keep full precision.
                    return Math.Round(totalMinutes / 60.0,2);
                case MSPDurationType.Days:
                    // Elapsed days are fixed 24-hour days of 1440 minutes, whatever the project's
                    // working day is.
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0);
                    else return totalMinutes / (60.0 * pj.HoursPerDay);
                case MSPDurationType.Weeks:
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0 * 7.0);
                    else return totalMinutes / (60.0 * pj.HoursPerWeek);
                case MSPDurationType.Months:
                    // Elapsed months are fixed 30-day months of 43200 minutes. Working months are
                    // HoursPerDay × DaysPerMonth hours, so 8 and 20 give 9600 minutes per month.
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0 * 30.0);
                    else return totalMinutes / (60.0 * pj.HoursPerDay * pj.DaysPerMonth);
                case MSPDurationType.Years:
                    // A year is twelve of the months computed in the case above, for both elapsed
                    // and working time.
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0 * 30.0 * 12.0);
                    else return totalMinutes / (60.0 * pj.HoursPerDay * pj.DaysPerMonth * 12.0);
                default:
                    return totalMinutes;
            }
        }

        /// <summary>
        /// Uses the same arithmetic as the MSPDurationType overload but is keyed by the interop
        /// PjUnit, with two differences. Hours are not rounded, so 100 minutes gives 1.666…. There
        /// is no year case, so any other unit falls to the default and returns the minutes
        /// unchanged.
        /// </summary>
        public static double ConvertMinutesToPrjDuration(int totalMinutes, PjUnit durType, Project pj, bool elapsedDuration = false)
        {
            switch (durType)
            {
                case PjUnit.pjMinute:
                    return totalMinutes;
                case PjUnit.pjHour:
                    return totalMinutes / 60.0;
                case PjUnit.pjDay:
                    if (elapsedDuration) return totalMinutes / 1440.0;
                    else return totalMinutes / (60.0 * pj.HoursPerDay);
                case PjUnit.pjWeek:
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0 * 7.0);
                    else return totalMinutes / (60.0 * pj.HoursPerWeek);
                case PjUnit.pjMonthUnit:
                    if (elapsedDuration) return totalMinutes / (60.0 * 24.0 * 30.0);
                    else return totalMinutes / (60.0 * pj.HoursPerDay * pj.DaysPerMonth);
                default:
                    return totalMinutes;
            }
        }

        /// <summary>
        /// Converts by PjFormatUnit, where elapsed or working time is part of the unit value rather
        /// than a flag. The plain, elapsed and estimated variants that share a divisor are grouped
        /// together, and minutes and hours divide the same either way. A unit not listed leaves
        /// correctedDur at its initial 0, whereas the other two overloads return the raw minutes.
        /// </summary>
        public static double ConvertMinutesToPrjDuration(int totalMinutes, PjFormatUnit durType, Project pj)
        {
            double correctedDur = 0;
            switch (durType)
            {
                case PjFormatUnit.pjMinutes:
                case PjFormatUnit.pjElapsedMinutes:
                case PjFormatUnit.pjMinutesEstimated:
                case PjFormatUnit.pjElapsedMinutesEstimated:
                    correctedDur = totalMinutes;
                    break;
                case PjFormatUnit.pjHours:
                case PjFormatUnit.pjElapsedHours:
                case PjFormatUnit.pjHoursEstimated:
                case PjFormatUnit.pjElapsedHoursEstimated:
                    correctedDur = totalMinutes / 60.0;
                    break;
                case PjFormatUnit.pjDays:
                case PjFormatUnit.pjDaysEstimated:
                    correctedDur = totalMinutes / (60.0 * pj.HoursPerDay);
                    break;
                case PjFormatUnit.pjWeeks:
                case PjFormatUnit.pjWeeksEstimated:
                    correctedDur = totalMinutes / (60.0 * pj.HoursPerWeek);
                    break;
                case PjFormatUnit.pjMonths:
                case PjFormatUnit.pjMonthsEstimated:
                    correctedDur = totalMinutes / (60.0 * pj.HoursPerDay * pj.DaysPerMonth);
                    break;
                // Elapsed days depend only on the format unit. For example, 2880 minutes gives 2
                // elapsed days whatever HoursPerDay is.
                case PjFormatUnit.pjElapsedDays:
                case PjFormatUnit.pjElapsedDaysEstimated:
                    correctedDur = totalMinutes / 1440.0;
                    break;
                case PjFormatUnit.pjElapsedWeeks:
                case PjFormatUnit.pjElapsedWeeksEstimated:
                    correctedDur = totalMinutes / (60.0 * 24.0 * 7.0);
                    break;
                case PjFormatUnit.pjElapsedMonths:
                case PjFormatUnit.pjElapsedMonthsEstimated:
                    correctedDur = totalMinutes / (60.0 * 24.0 * 30.0);
                    break;
            }
            return correctedDur;
        }

        /// <summary>
        /// Inverse of the first overload: multiplies by the minutes per unit, then casts to int,
        /// which truncates toward zero instead of rounding. Example: 0.999 hours gives 59.94 and
        /// returns 59, and -1.5 hours returns -90. A value rounded to 1.67 hours by the forward
        /// conversion comes back as 100.2, which truncates to 100.
        /// </summary>
        public static int ConvertPrjDurationToMinutes(double totalDuration, MSPDurationType durType, Project pj, bool elapsedDuration = false)
        {
            switch (durType)
            {
                case MSPDurationType.Minutes:
                    return (int)totalDuration;
                case MSPDurationType.Hours:
                    return (int)(totalDuration * 60.0);
                case MSPDurationType.Days:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerDay));
                case MSPDurationType.Weeks:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0 * 7.0));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerWeek));
                case MSPDurationType.Months:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0 * 30.0));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerDay * pj.DaysPerMonth));
                case MSPDurationType.Years:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0 * 30.0 * 12.0));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerDay * pj.DaysPerMonth * 12.0));
                default:
                    return (int)totalDuration;
            }
        }

        /// <summary>
        /// PjUnit form of the inverse, and the one ConvertDurationStringToDurationMinutes uses for
        /// every parsed suffix. The elapsedDuration flag matters only for day, week and month;
        /// minutes and hours convert the same either way. There is no year case, so any other unit
        /// returns the truncated input.
        /// </summary>
        public static int ConvertPrjDurationToMinutes(double totalDuration, PjUnit durType, Project pj, bool elapsedDuration = false)
        {
            switch (durType)
            {
                case PjUnit.pjMinute:
                    return (int)totalDuration;
                case PjUnit.pjHour:
                    return (int)(totalDuration * 60.0);
                case PjUnit.pjDay:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0));
                    else return (int)(totalDuration * (60 * pj.HoursPerDay));
                case PjUnit.pjWeek:
                    if (elapsedDuration) return (int)(totalDuration * (60.0 * 24.0 * 7.0));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerWeek));
                case PjUnit.pjMonthUnit:
                    // 60 × 24 × 30 is evaluated in integers as 43200, well within int range, and
                    // matches the double constant used elsewhere for elapsed months.
                    if (elapsedDuration) return (int)(totalDuration * (60 * 24 * 30));
                    else return (int)(totalDuration * (60.0 * pj.HoursPerDay * pj.DaysPerMonth));
                default:
                    return (int)totalDuration;
            }
        }

        /// <summary>
        /// Inverse of the PjFormatUnit overload: it accumulates the minute value as a double and
        /// truncates once at the end. A unit outside the listed cases returns 0. Example: 1.5 with
        /// pjElapsedWeeks gives 1.5 × 10080 = 15120.
        /// </summary>
        public static int ConvertPrjDurationToMinutes(double totalDuration, PjFormatUnit durType, Project pj)
        {
            double correctedDur = 0;
            switch (durType)
            {
                case PjFormatUnit.pjMinutes:
                case PjFormatUnit.pjElapsedMinutes:
                case PjFormatUnit.pjMinutesEstimated:
                case PjFormatUnit.pjElapsedMinutesEstimated:
                    correctedDur = totalDuration;
                    break;
                case PjFormatUnit.pjHours:
                case PjFormatUnit.pjElapsedHours:
                case PjFormatUnit.pjHoursEstimated:
                case PjFormatUnit.pjElapsedHoursEstimated:
                    correctedDur = totalDuration * 60;
                    break;
                case PjFormatUnit.pjDays:
                case PjFormatUnit.pjDaysEstimated:
                    correctedDur = totalDuration * (60.0 * pj.HoursPerDay);
                    break;
                case PjFormatUnit.pjWeeks:
                case PjFormatUnit.pjWeeksEstimated:
                    correctedDur = totalDuration * (60.0 * pj.HoursPerWeek);
                    break;
                case PjFormatUnit.pjMonths:
                case PjFormatUnit.pjMonthsEstimated:
                    correctedDur = totalDuration * (60.0 * pj.HoursPerDay * pj.DaysPerMonth);
                    break;
                case PjFormatUnit.pjElapsedDays:
                case PjFormatUnit.pjElapsedDaysEstimated:
                    correctedDur = totalDuration * 1440.0;
                    break;
                case PjFormatUnit.pjElapsedWeeks:
                case PjFormatUnit.pjElapsedWeeksEstimated:
                    correctedDur = totalDuration * (60.0 * 24.0 * 7.0);
                    break;
                case PjFormatUnit.pjElapsedMonths:
                case PjFormatUnit.pjElapsedMonthsEstimated:
                    correctedDur = totalDuration * (60.0 * 24.0 * 30.0);
                    break;
            }
            return (int)correctedDur;
        }

        /// <summary>
        /// Maps a unit suffix to a PjFormatUnit. Digits and hyphens are stripped first, then the
        /// rest is trimmed and lower-cased, so "3 Days" reduces to "days". A leading "e" selects
        /// elapsed units, a trailing "?" selects estimated ones, and the two combine as in "ed?".
        /// Anything unrecognised, including an empty string, gives pjDays. A null string makes
        /// Regex.Replace throw ArgumentNullException.
        /// </summary>
        public static PjFormatUnit GetDurationUnitType(string durationString)
        {
            string durString = Regex.Replace(durationString, "[\\d-]", string.Empty);

            PjFormatUnit formatType = PjFormatUnit.pjDays;
            switch (durString.Trim().ToLower())
            {
                // A bare "m" means minutes. Months need at least "mo", so "m" never selects
                // months.
                case "m":
                case "min":
                case "mins":
                case "minute":
                case "minutes":
                    formatType = PjFormatUnit.pjMinutes;
                    break;
                case "h":
                case "hr":
                case "hrs":
                case "hour":
                case "hours":
                    formatType = PjFormatUnit.pjHours;
                    break;
                case "d":
                case "dy":
                case "dys":
                case "day":
                case "days":
                    formatType = PjFormatUnit.pjDays;
                    break;
                case "w":
                case "wk":
                case "wks":
                case "week":
                case "weeks":
                    formatType = PjFormatUnit.pjWeeks;
                    break;
                case "mo":
                case "mon":
                case "month":
                case "months":
                    formatType = PjFormatUnit.pjMonths;
                    break;
                // The estimated forms are the plain spellings with "?" attached directly. With a
                // space before the "?", as in "d ?", nothing matches and the result is pjDays.
                case "m?":
                case "min?":
                case "mins?":
                case "minute?":
                case "minutes?":
                    formatType = PjFormatUnit.pjMinutesEstimated;
                    break;
                case "h?":
                case "hr?":
                case "hrs?":
                case "hour?":
                case "hours?":
                    formatType = PjFormatUnit.pjHoursEstimated;
                    break;
                case "d?":
                case "dy?":
                case "dys?":
                case "day?":
                case "days?":
                    formatType = PjFormatUnit.pjDaysEstimated;
                    break;
                case "w?":
                case "wk?":
                case "wks?":
                case "week?":
                case "weeks?":
                    formatType = PjFormatUnit.pjWeeksEstimated;
                    break;
                case "mo?":
                case "mon?":
                case "month?":
                case "months?":
                    formatType = PjFormatUnit.pjMonthsEstimated;
                    break;
                // Elapsed spellings are the plain ones with "e" joined directly in front. With a
                // space, as in "e d", nothing matches and the result is pjDays.
                case "em":
                case "emin":
                case "emins":
                case "eminute":
                case "eminutes":
                    formatType = PjFormatUnit.pjElapsedMinutes;
                    break;
                case "eh":
                case "ehr":
                case "ehrs":
                case "ehour":
                case "ehours":
                    formatType = PjFormatUnit.pjElapsedHours;
                    break;
                case "ed":
                case "edy":
                case "edys":
                case "eday":
                case "edays":
                    formatType = PjFormatUnit.pjElapsedDays;
                    break;
                case "ew":
                case "ewk":
                case "ewks":
                case "eweek":
                case "eweeks":
                    formatType = PjFormatUnit.pjElapsedWeeks;
                    break;
                case "emo":
                case "emon":
                case "emonth":
                case "emonths":
                    formatType = PjFormatUnit.pjElapsedMonths;
                    break;

                case "em?":
                case "emin?":
                case "emins?":
                case "eminute?":
                case "eminutes?":
                    formatType = PjFormatUnit.pjElapsedMinutesEstimated;
                    break;
                case "eh?":
                case "ehr?":
                case "ehrs?":
                case "ehour?":
                case "ehours?":
                    formatType = PjFormatUnit.pjElapsedHoursEstimated;
                    break;
                case "ed?":
                case "edy?":
                case "edys?":
                case "eday?":
                case "edays?":
                    formatType = PjFormatUnit.pjElapsedDaysEstimated;
                    break;
                case "ew?":
                case "ewk?":
                case "ewks?":
                case "eweek?":
                case "eweeks?":
                    formatType = PjFormatUnit.pjElapsedWeeksEstimated;
                    break;
                case "emo?":
                case "emon?":
                case "emonth?":
                case "emonths?":
                    formatType = PjFormatUnit.pjElapsedMonthsEstimated;
                    break;
                // The fallback, which is also the initial value, makes an unknown suffix parse as
                // working days.
                default:
                    formatType = PjFormatUnit.pjDays;
                    break;
            }
            return formatType;
        }

        /// <summary>
        /// Translates the project's default duration unit, a PjUnit, into the matching
        /// working-time, non-estimated PjFormatUnit. A null project, or a unit with no case here,
        /// leaves the pjDays starting value.
        /// </summary>
        public static PjFormatUnit GetDefaultDurationType(Project prj)
        {
            PjFormatUnit defDurType = PjFormatUnit.pjDays;
            if (prj != null)
            {
                switch (prj.DefaultDurationUnits)
                {
                    case PjUnit.pjMinute:
                        defDurType = PjFormatUnit.pjMinutes;
                        break;
                    case PjUnit.pjHour:
                        defDurType = PjFormatUnit.pjHours;
                        break;
                    case PjUnit.pjDay:
                        defDurType = PjFormatUnit.pjDays;
                        break;
                    case PjUnit.pjWeek:
                        defDurType = PjFormatUnit.pjWeeks;
                        break;
                    case PjUnit.pjMonthUnit:
                        defDurType = PjFormatUnit.pjMonths;
                        break;
                }
            }
            return defDurType;
        }

        /// <summary>
        /// Extension on an int minute count that renders it as text: the number, an optional space,
        /// then the unit label. An "e" goes before the label for elapsed units and a "?" after it
        /// for estimated ones. Hours are rounded to two decimals; days, weeks and months go through
        /// the MSPDurationType overload unrounded. Example: 600 minutes as pjDays with HoursPerDay
        /// 8 gives 1.25 with the day label pluralised, since 1.25 &gt; 1. A null project returns an
        /// empty string.
        /// </summary>
        public static string ConvertDurationMinutesToDurationString(this int dur, PjFormatUnit durationUnitType, Project prj)
        {
            if (prj == null) return string.Empty;
            string timeDisplayLabel;
            string durDisplaySpace;
            // The project's SpaceBeforeTimeLabels option decides whether a space separates the
            // number from the label.
            if (prj.SpaceBeforeTimeLabels) durDisplaySpace = " ";
            else durDisplaySpace = string.Empty;
            double durPrjUnits;
            switch (durationUnitType)
            {
                case PjFormatUnit.pjMinutes:
                    durPrjUnits = dur;
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMinuteLabelDisplay>(prj.MinuteLabelDisplay, durPrjUnits);
                    // double.ToString() uses the current culture, so the decimal separator may be
                    // a comma. ConvertDurationStringToDurationMinutes accepts either "." or ",",
                    // so the number part still parses back.
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
                case PjFormatUnit.pjHours:
                    durPrjUnits = Math.Round(dur / 60.0, 2);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPHourLabelDisplay>(prj.HourLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
                case PjFormatUnit.pjDays:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Days, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPDayLabelDisplay>(prj.DayLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
                case PjFormatUnit.pjWeeks:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Weeks, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPWeekLabelDisplay>(prj.WeekLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
                case PjFormatUnit.pjMonths:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Months, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMonthLabelDisplay>(prj.MonthLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
                case PjFormatUnit.pjElapsedMinutes:
                    durPrjUnits = dur;
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMinuteLabelDisplay>(prj.MinuteLabelDisplay, durPrjUnits);
                    // Elapsed text places "e" after the optional space and directly before the
                    // label, the same prefix form GetDurationUnitType looks for.
                    return durPrjUnits.ToString() + durDisplaySpace + "e"+ timeDisplayLabel;
                case PjFormatUnit.pjElapsedHours:
                    durPrjUnits = Math.Round(dur / 60.0, 2);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPHourLabelDisplay>(prj.HourLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e"+timeDisplayLabel;
                case PjFormatUnit.pjElapsedDays:
                    // Elapsed days divide by 1440 rather than the working day. With HoursPerDay 8,
                    // 480 minutes therefore prints as an unrounded 0.333… elapsed days instead of
                    // 1 day.
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Days, prj, true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPDayLabelDisplay>(prj.DayLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e"+timeDisplayLabel;
                case PjFormatUnit.pjElapsedWeeks:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Weeks,prj , true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPWeekLabelDisplay>(prj.WeekLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e"+timeDisplayLabel;
                case PjFormatUnit.pjElapsedMonths:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Months, prj, true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMonthLabelDisplay>(prj.MonthLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e"+timeDisplayLabel;
                case PjFormatUnit.pjMinutesEstimated:
                    durPrjUnits = dur;
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMinuteLabelDisplay>(prj.MinuteLabelDisplay, durPrjUnits);
                    // Estimated text appends "?" directly after the label, the position
                    // GetDurationUnitType checks and the parser strips.
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel + "?";
                case PjFormatUnit.pjHoursEstimated:
                    durPrjUnits = Math.Round(dur / 60.0, 2);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPHourLabelDisplay>(prj.HourLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel + "?";
                case PjFormatUnit.pjDaysEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Days, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPDayLabelDisplay>(prj.DayLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel + "?";
                case PjFormatUnit.pjWeeksEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Weeks, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPWeekLabelDisplay>(prj.WeekLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel + "?";
                case PjFormatUnit.pjMonthsEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Months, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMonthLabelDisplay>(prj.MonthLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel + "?";
                case PjFormatUnit.pjElapsedMinutesEstimated:
                    durPrjUnits = dur;
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMinuteLabelDisplay>(prj.MinuteLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e" + timeDisplayLabel + "?";
                case PjFormatUnit.pjElapsedHoursEstimated:
                    durPrjUnits = Math.Round(dur / 60.0, 2);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPHourLabelDisplay>(prj.HourLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e" + timeDisplayLabel + "?";
                case PjFormatUnit.pjElapsedDaysEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Days, prj, true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPDayLabelDisplay>(prj.DayLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e" + timeDisplayLabel + "?";
                case PjFormatUnit.pjElapsedWeeksEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Weeks, prj, true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPWeekLabelDisplay>(prj.WeekLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e" + timeDisplayLabel + "?";
                case PjFormatUnit.pjElapsedMonthsEstimated:
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Months, prj, true);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPMonthLabelDisplay>(prj.MonthLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + "e" + timeDisplayLabel + "?";
                default:
                    // Any other format unit is shown as working days without an "e" or "?" marker.
                    durPrjUnits = ConvertMinutesToPrjDuration(dur, MSPDurationType.Days, prj);
                    timeDisplayLabel = GetPrjTimeDisplayLabel<MSPDayLabelDisplay>(prj.DayLabelDisplay, durPrjUnits);
                    return durPrjUnits.ToString() + durDisplaySpace + timeDisplayLabel;
            }
        }

        /// <summary>
        /// Turns a project's label display setting into label text for the enum type T.
        /// displayFormat is converted to T by numeric value and passed to DescriptionAttr.
        /// Enum.ToObject does not check that the value is a defined member, so an unlisted number
        /// still converts.
        /// </summary>
        public static string GetPrjTimeDisplayLabel<T>(short displayFormat, double durNum) where T : Enum
        {
            string timeLabel = CyraVik.Common.TextServices.ExtentionMethods.DescriptionAttr((T)Enum.ToObject(typeof(T), displayFormat));
            // Plural rule: an "s" is added for exactly 0 or more than 1 unit. So 2 and 0 get it,
            // while 1, 0.5 and any negative value stay singular.
            if (durNum == 0 || durNum > 1)
            {
                // Display setting 0 is never pluralised, whatever the duration.
                if (displayFormat != 0)
                {
                    timeLabel += "s";
                }
            }
            return timeLabel;
        }

        /// <summary>
        /// Parses text such as "2.5h", "3 ed" or "1,5 d?" into minutes. The regex takes an optional
        /// sign, digits and an optional decimal part, with the remainder as the unit suffix. Text
        /// that does not start with a number, such as "h", ".5h" or an empty string, returns 0.
        /// Example: "2.5h" splits into 2.5 and "h", maps to pjHours, and returns 150.
        /// </summary>
        public static int ConvertDurationStringToDurationMinutes(string dur, Project pj)
        {
            int correctedDur = 0;
            // A null string throws NullReferenceException here. Every "?" is removed before
            // matching, so estimated text converts exactly like its plain form.
            dur = dur.Replace("?",string.Empty);
            string durString;
            double durNum;
            // Whitespace before the number and before the suffix is absorbed by the \s* parts, so
            // "  3   days" yields 3 and "days". Trailing spaces stay in the suffix and are trimmed
            // later by GetDurationUnitType.
            Match match = Regex.Match(dur, @"^\s*([+-]?\d+(?:[.,]\d+)?)\s*(.*)$");

            if (match.Success)
            {
                // The comma is turned into a dot and parsed with the invariant culture, so "1,5"
                // reads as 1.5 on any machine. There is no thousands-separator handling, so
                // "1,500" also reads as 1.5.
                durNum = Double.Parse(match.Groups[1].Value.Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture);
                durString = match.Groups[2].Value;
            }
            else
            {
                return 0;
            }

            PjFormatUnit formatType;
            // A bare number uses the project's default duration unit. For example, "4" on a
            // project defaulting to hours gives 240 minutes.
            if (durString != string.Empty)
            {
                formatType = GetDurationUnitType(durString);
            }
            else
            {
                formatType = GetDefaultDurationType(pj);
            }

            // Each format unit is reduced to the matching PjUnit plus an elapsed flag. Example: "3
            // ed" gives pjElapsedDays and 3 × 1440 = 4320 minutes, while "3 d" with HoursPerDay 8
            // gives 1440. For minutes and hours the flag changes nothing.
            switch (formatType)
            {
                case PjFormatUnit.pjMinutes:
                case PjFormatUnit.pjMinutesEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjMinute, pj, false);
                    break;
                case PjFormatUnit.pjHours:
                case PjFormatUnit.pjHoursEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjHour, pj, false);
                    break;
                case PjFormatUnit.pjDays:
                case PjFormatUnit.pjDaysEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjDay, pj, false);
                    break;
                case PjFormatUnit.pjWeeks:
                case PjFormatUnit.pjWeeksEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjWeek, pj, false);
                    break;
                case PjFormatUnit.pjMonths:
                case PjFormatUnit.pjMonthsEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjMonthUnit, pj, false);
                    break;
                case PjFormatUnit.pjElapsedMinutes:
                case PjFormatUnit.pjElapsedMinutesEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjMinute, pj, true);
                    break;
                case PjFormatUnit.pjElapsedHours:
                case PjFormatUnit.pjElapsedHoursEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjHour, pj, true);
                    break;
                case PjFormatUnit.pjElapsedDays:
                case PjFormatUnit.pjElapsedDaysEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjDay, pj, true);
                    break;
                case PjFormatUnit.pjElapsedWeeks:
                case PjFormatUnit.pjElapsedWeeksEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjWeek, pj, true);
                    break;
                case PjFormatUnit.pjElapsedMonths:
                case PjFormatUnit.pjElapsedMonthsEstimated:
                    correctedDur = ConvertPrjDurationToMinutes(durNum, PjUnit.pjMonthUnit, pj, true);
                    break;
            }
            return correctedDur;
        }

        /// <summary>
        /// Maps a PjUnit to its working-time, non-estimated PjFormatUnit. It uses the same table as
        /// GetDefaultDurationType but without a project, and unmatched units give pjDays.
        /// </summary>
        public static PjFormatUnit GetDurationFormatUnitFromPjUnit(PjUnit unit)
        {
            switch (unit)
            {
                case PjUnit.pjMinute: return PjFormatUnit.pjMinutes;
                case PjUnit.pjHour: return PjFormatUnit.pjHours;
                case PjUnit.pjDay: return PjFormatUnit.pjDays;
                case PjUnit.pjWeek: return PjFormatUnit.pjWeeks;
                case PjUnit.pjMonthUnit: return PjFormatUnit.pjMonths;
                default: return PjFormatUnit.pjDays;
            }
        }

        /// <summary>
        /// Returns true for the ten elapsed format units, plain and estimated, and false for every
        /// other value, including the working-time units.
        /// </summary>
        public static bool IsDurationFormatElapsed(PjFormatUnit durationFormat )
        {
            switch (durationFormat)
            {
                case PjFormatUnit.pjElapsedMinutes: return true;
                case PjFormatUnit.pjElapsedHours: return true;
                case PjFormatUnit.pjElapsedDays: return true;
                case PjFormatUnit.pjElapsedWeeks: return true;
                case PjFormatUnit.pjElapsedMonths: return true;
                case PjFormatUnit.pjElapsedMinutesEstimated: return true;
                case PjFormatUnit.pjElapsedHoursEstimated: return true;
                case PjFormatUnit.pjElapsedDaysEstimated: return true;
                case PjFormatUnit.pjElapsedWeeksEstimated: return true;
                case PjFormatUnit.pjElapsedMonthsEstimated: return true;
                default: return false;
            }
        }
    }
}
