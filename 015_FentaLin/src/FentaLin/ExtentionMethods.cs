/*
 * Extension methods on DateTime that flag the DateTime.MinValue and DateTime.MaxValue sentinels
 * and give a date's calendar quarter or fiscal quarter. In the fiscal numbering the year starts in
 * October. DateUtilities calls Quarter and FiscalQuarter to pick which quarter-start and
 * quarter-end dates to build.
 */
using System;

namespace FentaLin
{
    public static class ExtentionMethods
    {

        #region Methods
        public static bool IsMaxOrMinValue(this DateTime date)
        {
            bool fterm = false;
            // The non-short-circuit | evaluates both comparisons, but the result is the same as
            // with ||.
            if (date == DateTime.MaxValue | date == DateTime.MinValue)
            {
                fterm = true;
            }
            return fterm;
        }
        public static int Quarter(this DateTime date)
        {
            //Returns the qurter of year for the given date for CALENDAR quarters
            int qNum = 0;
            // The four month ranges do not overlap, and DateTime.Month is always 1 to 12, so
            // exactly one branch sets qNum and 0 is never returned.
            if (date.Month >= 1 & date.Month <= 3)
            {
                qNum = 1;
            }
            if (date.Month >= 4 & date.Month <= 6)
            {
                qNum = 2;
            }
            if (date.Month >= 7 & date.Month <= 9)
            {
                qNum = 3;
            }
            if (date.Month >= 10 & date.Month <= 12)
            {
                qNum = 4;
            }
            return qNum;

        }

        public static int FiscalQuarter(this DateTime date)
        {
            //Returns the qurter of year for the given date for FISCAL quarters
            int qNum = 0;

            // The fiscal numbers run one quarter ahead of the calendar numbers. For example, 15
            // Feb returns 2, 10 Aug returns 4 and 20 Nov returns 1.
            if (date.Month >= 1 & date.Month <= 3)
            {
                qNum = 2;
            }

            if (date.Month >= 4 & date.Month <= 6)
            {
                qNum = 3;
            }

            if (date.Month >= 7 & date.Month <= 9)
            {
                qNum = 4;
            }

            if (date.Month >= 10 & date.Month <= 12)
            {
                qNum = 1;
            }
            return qNum;
        }
    } 
    #endregion
}
