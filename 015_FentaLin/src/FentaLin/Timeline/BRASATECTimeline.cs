/*
 * Holds the target presentation, the slide ID and a reference to the timeline settings.
 * CreateTimeline records which presentation and slide the timeline belongs to. The static helpers
 * classify display formats: quarter and year formats as fiscal or not, and increment formats as
 * continuous by their enum name. BRASATECTimelineRow uses the year and quarter checks to choose
 * between calendar and fiscal boundaries when it snaps dates.
 */
using System;
using System.Linq;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;
using Microsoft.Win32;

namespace FentaLin.Timeline
{
    public class BRASATECTimeline
    {
        #region Properties
        public Presentation Presentation { get; set; }
        public int SlideID { get; set; }

        public ISSITimelineSettings TimelineSettings { get; set; }

        /// <summary>
        /// The settings are kept by reference. Presentation and SlideID stay unset until
        /// CreateTimeline is called.
        /// </summary>
        public BRASATECTimeline(ISSITimelineSettings timelineSettings)
        {
            TimelineSettings = timelineSettings;
        }
        #endregion

        #region Methods

        #region Flow Control Methods

        #region Timeline drawing methods
        public void CreateTimeline(Presentation pres, int slideID)
        {
            Presentation = pres;
            SlideID = slideID;
        } 
        #endregion
        #endregion

        #region Utility Methods
        public static bool IsQuarterFormatFiscal(USAQuarterFormat usaQtrFormat)
        {
            bool fterm = false;
            // Only these eight formats count as fiscal. Any other USAQuarterFormat value, such as
            // Q_Num, returns false.
            if (usaQtrFormat == USAQuarterFormat.GFQ_Num |
                    usaQtrFormat == USAQuarterFormat.GFQ_Num_yy |
                    usaQtrFormat == USAQuarterFormat.GFQ_Num_yyyy |
                    usaQtrFormat == USAQuarterFormat.Q_Num_FYyy |
                    usaQtrFormat == USAQuarterFormat.Q_Num_FYyyyy |
                    usaQtrFormat == USAQuarterFormat.Q_Num_Fiscal |
                    usaQtrFormat == USAQuarterFormat.Q_Num_yy_Fiscal |
                    usaQtrFormat == USAQuarterFormat.Q_Num_yyyy_Fiscal)
            {
                fterm = true;
            }
            return fterm;
        }

        public static bool IsYearFormatFiscal(USAYearFormat usaYrFormat)
        {
            bool fterm = false;
            // Only FY_yy and FY_yyyy are fiscal, so yyyy and any other year format return false.
            if (usaYrFormat == USAYearFormat.FY_yy | usaYrFormat == USAYearFormat.FY_yyyy)
            {
                fterm = true;
            }

            return fterm;
        }

        public static bool IsIncrementFormatContinuous(TimelineIncrementFormat incrementFormat)
        {
            bool fterm = false;
            // The test uses the enum member's name, so renaming a TimelineIncrementFormat member
            // can change the result.
            if (incrementFormat.ToString().Contains("Continuous"))
            {
                fterm = true;
            }
            return fterm;
        }


        public static string FormatMonthIncrementDate(TimelineIncrementFormat incrementFormat, DateTime date)
        {
            return "";
        }
        #endregion

        #endregion
    }
}
