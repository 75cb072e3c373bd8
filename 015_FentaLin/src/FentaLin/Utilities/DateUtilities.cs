using System;

namespace FentaLin.Utilities
{
    public static class DateUtilities
    {
        public static bool IsDateMaxOrMin(DateTime date)
        {
            bool fterm = false;
            if (date == DateTime.MaxValue | date == DateTime.MinValue)
            {
                fterm = true;
            }
            return fterm;
        }

        /// <summary>
        /// Fiscal years begin on 1 Oct, of the prior year for dates before October. Calendar years begin on 1 Jan.
        /// </summary>
        public static DateTime GetFirstDateOfYear(DateTime date, bool useFiscalCalendar = false)
        {
            DateTime d;
            //Use Jan 1 of the given year
            if (useFiscalCalendar == false)
            {
                d = new DateTime(date.Year, 1, 1);
            }
            else
            {
                //use Oct 1 that starts the fiscal year containing the date
                d = new DateTime(date.Month >= 10 ? date.Year : date.Year - 1, 10, 1);
            }
            return d;
        }

        /// <summary>
        /// DaysInMonth gives 31 for December and 30 for September.
        /// </summary>
        public static DateTime GetLastDateOfYear(DateTime date, bool useFiscalCalendar = false)
        {
            DateTime d;
            //Use the last day of Dec for CY or Sep if Fiscal
            if (useFiscalCalendar == false)
            {
                d = new DateTime(date.Year, 12, DateTime.DaysInMonth(date.Year, 12));
            }
            else
            {
                int fy = date.Month >= 10 ? date.Year + 1 : date.Year;
                d = new DateTime(fy, 9, DateTime.DaysInMonth(fy, 9));
            }
            return d;
        }

        /// <summary>
        /// The quarter number comes from Quarter or FiscalQuarter. The year always stays the date's
        /// own year, and only the month is chosen.
        /// </summary>
        public static DateTime GetFirstDateOfQuarter(DateTime date, bool useFiscalCalendar = false)
        {
            DateTime d = date;
            int qNum;
            if (useFiscalCalendar == false)
            {
                //Use ExtentionMethods.Quarter to get the quarter number we are in.
                qNum = date.Quarter();
            }
            else
            {
                //Use ExtentionMethods.FiscalQuarter to get the quarter number we are in
                qNum = date.FiscalQuarter();
            }

            #region Set the date to the first day of the quarter's month
            switch (qNum)
            {
                // Fiscal Q1 months are Oct–Dec, so their start is 1 Oct of that same year.
                case 1: //Q1 - Jan 1, Oct 1
                        //Use Jan 1 for CY quarters or Oct 1 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 1, 1);
                    }
                    else
                    {
                        d = new DateTime(date.Year, 10, 1);
                    }
                    break;

                case 2: //Q2 - Apr 1, Jan 1
                        //Use Apr 1 for CY quarters or Jan 1 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 4, 1);
                    }
                    else
                    {
                        d = new DateTime(date.Year, 1, 1);
                    }
                    break;

                case 3: //Q3 - Jul 1, Apr 1
                        //Use Jul 1 for CY quarters or Aup 1 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 7, 1);
                    }
                    else
                    {
                        d = new DateTime(date.Year, 4, 1);
                    }
                    break;

                case 4: //Q4 - Oct 1, Jul 1
                        //Use Oct 1 for CY quarters or Jul 1 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 10, 1);
                    }
                    else
                    {
                        d = new DateTime(date.Year, 7, 1);
                    }
                    break;
            }
            #endregion
            return d;
        }

        /// <summary>
        /// Mirrors GetFirstDateOfQuarter, returning the last day of the quarter's final month in
        /// the date's year.
        /// </summary>
        public static DateTime GetLastDateOfQuarter(DateTime date, bool useFiscalCalendar = false)
        {
            DateTime d = date;
            int qNum;
            if (useFiscalCalendar == false)
            {
                //Use ExtentionMethods.Quarter to get the quarter number we are in.
                qNum = date.Quarter();
            }
            else
            {
                //Use ExtentionMethods.FiscalQuarter to get the quarter number we are in
                qNum = date.FiscalQuarter();
            }

            #region Set the date to the last day of the quarter's last month
            switch (qNum)
            {
                case 1: //Q1 - Mar 31, Dec 31
                        //Use Mar 31 for CY quarters or Dec 31 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        // DateTime.DaysInMonth gives 31 for March. No quarter ends in February, so
                        // leap years do not change these results.
                        d = new DateTime(date.Year, 3, DateTime.DaysInMonth(date.Year, 3));
                    }
                    else
                    {
                        d = new DateTime(date.Year, 12, DateTime.DaysInMonth(date.Year, 12));
                    }
                    break;

                case 2: //Q2 - Jun 30, Mar 31
                        //Use Jun 30 for CY quarters or Mar 31 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 6, DateTime.DaysInMonth(date.Year, 6));
                    }
                    else
                    {
                        d = new DateTime(date.Year, 3, DateTime.DaysInMonth(date.Year, 3));
                    }
                    break;

                case 3: //Q3 - Sep 30, Jun 30
                        //Use Sep 30 for CY quarters or Jun 30 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 9, DateTime.DaysInMonth(date.Year, 9));
                    }
                    else
                    {
                        d = new DateTime(date.Year, 6, DateTime.DaysInMonth(date.Year, 6));
                    }
                    break;

                case 4: // - Dec 31, Sep 30
                        //Use Dec 31 for CY quarters or Sep 30 for FY quarters
                    if (useFiscalCalendar == false)
                    {
                        d = new DateTime(date.Year, 12, DateTime.DaysInMonth(date.Year, 12));
                    }
                    else
                    {
                        d = new DateTime(date.Year, 9, DateTime.DaysInMonth(date.Year, 9));
                    }
                    break;
            }
            #endregion
            return d;
        }
    }
}
