/*
 * Describes one row of timeline increments: whether it is shown, its increment unit, label format,
 * height and shape style. TimelineIncrementFormat holds every label format for years, quarters and
 * months in one sequence, numbered implicitly from 0 to 70. MonthFormat and USAQuarterFormat
 * mirror slices of that sequence at fixed offsets. Its member order therefore matters: inserting
 * or moving a member shifts every later number.
 */
using PPT = Microsoft.Office.Interop.PowerPoint;
using BRASATECShapeStyles = FentaLin.ShapeStyles;
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region ISSITimelineRowSettings

    /// <summary>
    /// ISSITimelineSettings holds five of these, Row1Settings through Row5Settings.
    /// </summary>
    public interface ISSITimelineRowSettings
    {
        #region Properties

        bool IncludeRow { get; set; }

        /// <summary>
        /// The type allows any member, including one from another unit's range, such as MMM on a
        /// row whose IncrementType is CalendarYear.
        /// </summary>
        TimelineIncrementFormat IncrementFormat { get; set; }

        float IncrementHeight { get; set; }

        /// <summary>
        /// Resolves through the alias to FentaLin.ShapeStyles.ShapeStyles, which is a different
        /// type from the FentaLin.ShapeStyle enum.
        /// </summary>
        BRASATECShapeStyles.ShapeStyles IncrementShapeStyle { get; set; }

        /// <summary>
        /// Inside this namespace this resolves to the nested TimelineIncrementType below, not
        /// FentaLin.TimelineIncrementType.
        /// </summary>
        TimelineIncrementType IncrementType { get; set; }

        #endregion Properties
    }

    #endregion ISSITimelineRowSettings

    #region TimelineIncrementType

    /// <summary>
    /// Shares its simple name with FentaLin.TimelineIncrementType, but the members and numbers
    /// differ. For example, Month is 3 here but 2 there, so stored numbers do not carry across.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TimelineIncrementType
    {
        [Description("Calendar Year")]
        CalendarYear,
        [Description("Fiscal Year")]
        FiscalYear,
        [Description("Quarter")]
        Quarter,
        /// <summary>
        /// Set to 7 so it takes the number after Hour. Without it FiscalQuarter would count on from
        /// Quarter to 3 and share that value with Month.
        /// </summary>
        [Description("Fiscal Quarter")]
        FiscalQuarter = 7,
        /// <summary>
        /// Resets the numbering to 3, so Week, Day and Hour follow as 4, 5 and 6. Dropping it would
        /// make Month 8 and Hour 11, shifting every stored value.
        /// </summary>
        [Description("Month")]
        Month = 3,
        [Description("Week")]
        Week,
        [Description("Day")]
        Day,
        [Description("Hour")]
        Hour,
    }

    #endregion TimelineIncrementType

    #region TimelineIncrementFormat

    /// <summary>
    /// Numbered implicitly from 0. Year formats take 0–8; quarter formats take 9–25 (calendar 9–11,
    /// GFQ 12–14, fiscal 15–19, continuous 20–25); month formats take 26–70. Region markers do not
    /// affect numbering; only line order does.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TimelineIncrementFormat
    {
        #region Year

            #region Calendar Year

                /// <summary>
                /// yyyy is 0, so a default-initialised format field holds this year format.
                /// </summary>
                [Description(@"yyyy")]
                yyyy,

            #endregion Calendar Year

            #region Fiscal Year

                [Description(@"FY yy")]
                FY_yy,

                [Description(@"FY yyyy")]
                FY_yyyy,

                /// <summary>
                /// The continuous formats label increments with a running count from the first one,
                /// per the descriptions. The From end variants below run the same count in reverse.
                /// </summary>
                [Description(@"Y1,Y2,Y3,Y4... (From start)")]
                Y_ContinuousFromStart,

                [Description(@"Yr 1,Yr 2,Yr 3,Yr 4... (From start)")]
                Yr_ContinuousFromStart,

                [Description(@"Year 1,Year 2,Year 3,Year 4... (From start)")]
                Year_ContinuousFromStart,

                [Description(@"Y4,Y3,Y2,Y1... (From end)")]
                Y_ContinuousFromEnd,

                [Description(@"Yr 4,Yr 3,Yr 2,Yr 1... (From end)")]
                Yr_ContinuousFromEnd,

                [Description(@"Year 4,Year 3,Year 2,Year 1... (From end)")]
                Year_ContinuousFromEnd,

            #endregion Fiscal Year

        #endregion Year

        #region Quarter

            #region Calendar Quarter

                /// <summary>
                /// Q_Num is 9. USAQuarterFormat subtracts it from its continuous members, so each
                /// USAQuarterFormat value sits exactly 9 below its namesake here, e.g.
                /// Q_ContinuousFromStart is 20 here and 11 there.
                /// </summary>
                [Description(@"Q#")]
                Q_Num,

                [Description(@"Q#-yy")]
                Q_Num_yy,

                [Description(@"Q#-yyyy")]
                Q_Num_yyyy,

             #endregion Calendar Quarter

            #region USA Quarter

                /// <summary>
                /// The GFQ formats sit at 12–14, between the calendar and fiscal quarter groups.
                /// USAQuarterFormat keeps them in this same order; QuarterFormat has neither GFQ
                /// nor fiscal members.
                /// </summary>
                [Description(@"GFQ#")]
                GFQ_Num,

                [Description(@"GFQ#-yy")]
                GFQ_Num_yy,

                [Description(@"GFQ#-yyyy")]
                GFQ_Num_yyyy,

            #endregion USA Quarter

            #region Fiscal Quarter

                [Description(@"Q#-FYyy")]
                Q_Num_FYyy,

                [Description(@"Q#-FYyyyy")]
                Q_Num_FYyyyy,

                [Description(@"Q# (Fiscal)")]
                Q_Num_Fiscal,

                [Description(@"Q#-yy (Fiscal)")]
                Q_Num_yy_Fiscal,

                [Description(@"Q#-yyyy (Fiscal)")]
                Q_Num_yyyy_Fiscal,

                [Description(@"Q1,Q2,Q3,Q4... (From start)")]
                Q_ContinuousFromStart,

                [Description(@"Qtr 1,Qtr 2,Qtr 3,Qtr 4... (From start)")]
                Qtr_ContinuousFromStart,

                [Description(@"Quarter 1,Quarter 2,Quarter 3,Quarter 4... (From start)")]
                Quarter_ContinuousFromStart,

                [Description(@"Q4,Q3,Q2,Q1... (From end)")]
                Q_ContinuousFromEnd,

                [Description(@"Qtr 4,Qtr 3,Qtr 2,Qtr 1... (From end)")]
                Qtr_ContinuousFromEnd,

                [Description(@"Quarter 4,Quarter 3,Quarter 2,Quarter 1... (From end)")]
                Quarter_ContinuousFromEnd,

            #endregion Fiscal Quarter

        #endregion Quarter

        #region Month

             #region Calendar Month

                /// <summary>
                /// M_Num is 26. MonthFormat repeats members 26 to 70 in the same order starting
                /// from 0, so a MonthFormat value plus 26 gives the same-named member here; e.g.
                /// MonthFormat.MMM is 4 and maps to 30.
                /// </summary>
                [Description("M - Number")]
                M_Num,

                [Description("MM - Number")]
                MM_Num,

                [Description("M - Alpha")]
                M_Alpha,

                [Description("MM - Alpha")]
                MM_Alpha,

                [Description("MMM")]
                MMM,

                [Description("MMMM")]
                MMMM,

            #endregion Calendar Month

            #region Two-Digit Year Month

                [Description("M-yy")]
                M_dash_yy,

                [Description("MM-yy")]
                MM_dash_yy,

                [Description("MMM-yyy")]
                MMM_dash_yy,

                [Description("MMMM-yyy")]
                MMMM_dash_yy,

                [Description("M-yyyy")]
                M_dash_yyyy,

                [Description("MM-yyyy")]
                MM_dash_yyyy,

                [Description("MMM-yyyy")]
                MMM_dash_yyyy,

                [Description("MMMM-yyyy")]
                MMMM_dash_yyyy,

                [Description("M/yy")]
                M_slash_yy,

                [Description("MM/yy")]
                MM_slash_yy,

                [Description("MMM/yyy")]
                MMM_slash_yy,

                [Description("MMMM/yyy")]
                MMMM_slash_yy,

                [Description("M/yyyy")]
                M_slash_yyyy,

                [Description("MM/yyyy")]
                MM_slash_yyyy,

                [Description("MMM/yyyy")]
                MMM_slash_yyyy,

                [Description("MMMM/yyyy")]
                MMMM_slash_yyyy,

                [Description("yy-M")]
                yy_dash_M,

                [Description("yy-MM")]
                yy_dash_MM,

                [Description("yy-MMM")]
                yy_dash_MMM,

                [Description("yy-MMMM")]
                yy_dash_MMMM,

                [Description("yyyy-M")]
                yyyy_dash_M,

                [Description("yyyy-MM")]
                yyyy_dash_MM,

                [Description("yyyy-MMM")]
                yyyy_dash_MMM,

                [Description("yyyy-MMMM")]
                yyyy_dash_MMMM,

                [Description("yy/M")]
                yy_slash_M,

                [Description("yy/MM")]
                yy_slash_MM,

                [Description("yy/MMM")]
                yy_slash_MMM,

                [Description("yy/MMMM")]
                yy_slash_MMMM,

                [Description("yyyy/M")]
                yyyy_slash_M,

                [Description("yyyy/MM")]
                yyyy_slash_MM,

                [Description("yyyy/MMM")]
                yyyy_slash_MMM,

                [Description("yyyy/MMMM")]
                yyyy_slash_MMMM,

                /// <summary>
                /// yyyyMM is 64, the last fixed month format; the six continuous month formats
                /// follow at 65–70.
                /// </summary>
                [Description("yyyyMM")]
                yyyyMM,

            #endregion Two-Digit Year Month

            #region Continuous Month

                [Description(@"M1,M2,M3,M4... (From start)")]
                M_ContinuousFromStart,

                [Description(@"Mon 1,Mon 2,Mon 3,Mon 4... (From start)")]
                Mon_ContinuousFromStart,

                [Description(@"Month 1,Month 2,Month 3,Month 4... (From start)")]
                Month_ContinuousFromStart,

                [Description(@"M4,M3,M2,M1... (From end)")]
                M_ContinuousFromEnd,

                [Description(@"Mon 4,Mon 3,Mon 2,Mon 1... (From end)")]
                Mon_ContinuousFromEnd,

                /// <summary>
                /// Month_ContinuousFromEnd is 70, the highest value. A member appended after it
                /// takes 71 and shifts nothing, while one inserted earlier shifts every later value
                /// and breaks the 26 offset MonthFormat relies on.
                /// </summary>
                [Description(@"Month 4,Month 3,Month 2,Month 1... (From end)")]
                Month_ContinuousFromEnd,

            #endregion Continuous Month

        #endregion Month
    }

    #endregion TimelineIncrementFormat
}
