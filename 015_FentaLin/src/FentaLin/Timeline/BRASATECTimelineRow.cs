/*
 * Configures one timeline row from an increment type, a format string, a shape style and a height.
 * CreateRow records the date range and margins, then sizes each increment as the usable slide
 * width divided by the number of increments between the two dates. The increment count comes from
 * Visual Basic's DateDiff, using the interval that matches the increment type. A helper snaps a
 * date to the start of its year, quarter, month, day or hour.
 */
using System.Collections.Generic;
using Microsoft.Office.Interop.PowerPoint;
using Microsoft.VisualBasic;
using FentaLin.Utilities;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineRow : System.IDisposable
    {
        #region Fields
        /// <summary>
        /// These three fields are set only by CreateRow, and the private width and count helpers
        /// read them.
        /// </summary>
        protected System.DateTime _start;
        protected System.DateTime _finish;
        protected TimelineMargin _margin;
        #endregion

        #region Properties
        public Presentation Presentation { get; set; }

        public int SlideID { get; set; }

        public TimelineIncrementType IncrementType { get; set; }

        public List<BRASATECTimelineIncrement> Increments { get; }

        public string IncrementFormat { get; set; }

        public ShapeStyles.ShapeStyles RowShapeStyle { get; set; }

        public int Height { get; set; }
        #endregion

        #region Constructors

        public BRASATECTimelineRow()
        {

        }
        public BRASATECTimelineRow(TimelineIncrementType incrementType, string incrementFormat, ShapeStyles.ShapeStyles rowShapeStyle, int rowHeight)
        {
            IncrementType = incrementType;
            IncrementFormat = incrementFormat;
            RowShapeStyle = rowShapeStyle;
            Height = rowHeight;
        }
        #endregion

        #region Methods

        #region Methods - Public

        public void CreateRow(int rowTop, System.DateTime startDate, System.DateTime finishDate, TimelineMargin margin)
        {
            // A row is set up only when neither date is DateTime.MinValue or DateTime.MaxValue.
            // Otherwise the call changes nothing.
            if(!startDate.IsMaxOrMinValue() & !finishDate.IsMaxOrMinValue())
            {
                _start = startDate;
                _finish = finishDate;
                _margin = margin;

                // The fields are assigned before this call because the width helper reads them.
                // Presentation must already be set, because the helper reads its page setup.
                var rowWidth = GetIncrementWidth();
            }
        }
        #endregion

        #region Methods - Private

        private float GetIncrementWidth()
        {
            // For example, a 960-point slide with 30-point side margins and 12 increments gives
            // (960 - 60) / 12 = 75 points. The division is float division, so a count of 0 gives
            // infinity rather than an exception.
            return ((Presentation.PageSetup.SlideWidth - (_margin.Left + _margin.Right)) / GetNumberOfIncrements());
        }

        private int GetNumberOfIncrements()
        {
            DateInterval dateInterval;
            // Any increment type without a case is counted in months.
            switch (IncrementType)
            {
                case TimelineIncrementType.CalendarYear:
                    dateInterval = DateInterval.Year;
                    break;
                case TimelineIncrementType.Quarter:
                    dateInterval = DateInterval.Quarter;
                    break;
                case TimelineIncrementType.Month:
                    dateInterval = DateInterval.Month;
                    break;
                case TimelineIncrementType.Day:
                    dateInterval = DateInterval.Day;
                    break;
                case TimelineIncrementType.Hour:
                    dateInterval = DateInterval.Hour;
                    break;
                default:
                    dateInterval = DateInterval.Month;
                    break;
            }
            // For Year, Quarter and Month, DateDiff compares calendar parts, not elapsed time.
            // Month from 31 Jan to 1 Feb gives 1, and Year from 1 Jan to 31 Dec of the same year
            // gives 0. A finish before the start gives a negative count. The week arguments affect
            // only week intervals, which are not used here.
            return (int)DateAndTime.DateDiff(dateInterval, _start, _finish, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1);
        }
        private System.DateTime ConvertIncrementDateToBegginingOfFormat(System.DateTime date)
        {
            System.DateTime d = date;

            // Any increment type without a case returns the date unchanged.
            switch (IncrementType)
            {
                case TimelineIncrementType.CalendarYear:
                    // The fixed yyyy format is not fiscal, so years here start on 1 Jan.
                    d = DateUtilities.GetFirstDateOfYear(date, BRASATECTimeline.IsYearFormatFiscal(USAYearFormat.yyyy));
                    break;
                case TimelineIncrementType.Quarter:
                    // Q_Num is not fiscal either, so quarters snap to calendar starts. For
                    // example, 15 May becomes 1 Apr.
                    d = DateUtilities.GetFirstDateOfQuarter(date, BRASATECTimeline.IsQuarterFormatFiscal(USAQuarterFormat.Q_Num));
                    break;
                case TimelineIncrementType.Month:
                    // The new DateTime has an Unspecified Kind, and the time of day drops to
                    // midnight. For example, 15 May 14:30 becomes 1 May 00:00.
                    d = new System.DateTime(date.Year, date.Month, 1);
                    break;
                case TimelineIncrementType.Day:
                    d = new System.DateTime(date.Year, date.Month, date.Day, 0, 0, 0);
                    break;
                case TimelineIncrementType.Hour:
                    // This keeps the hour and zeroes minutes and seconds, so 09:47:12 becomes
                    // 09:00:00.
                    d = new System.DateTime(date.Year, date.Month, date.Day, date.Hour, 0, 0);
                    break;
            }

            return d;
        }


        #endregion

        #region Methods - Public Interface Methods


        public void DeleteRow()
        {

        }

        public void Dispose()
        {
        }
        #endregion
        #endregion

    }
}
