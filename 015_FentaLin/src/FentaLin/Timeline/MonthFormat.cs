/*
 * Holds MonthFormat and MonthlyGridlineFrequency. MonthFormat repeats the month members of
 * TimelineIncrementFormat in the same order but numbers them from 0, so each value is 26 below its
 * namesake there. MonthlyGridlineFrequency continues the gridline numbering chain one past
 * DailyGridlineFrequency.Every7Days, and GridlineFrequency and QuarterlyGridlineFrequency build on
 * its EveryMonth.
 */
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region MonthFormat

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MonthFormat
    {
        #region Calendar

            /// <summary>
            /// M_Num is 0 here and 26 in TimelineIncrementFormat, so a conversion adds 26; e.g.
            /// M_dash_yy is 6 here and maps to 32.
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

        #endregion Calendar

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
            /// yyyyMM is 38 here and 64 in TimelineIncrementFormat; the continuous members after it
            /// take 39–44.
            /// </summary>
            [Description("yyyyMM")]
            yyyyMM,

        #endregion Two-Digit Year Month

        #region Continuous

            /// <summary>
            /// Implicit numbering continues from yyyyMM. A fixed format added above this line but
            /// not at the same spot in TimelineIncrementFormat breaks the 26 offset for every later
            /// member.
            /// </summary>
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

            [Description(@"Month 4,Month 3,Month 2,Month 1... (From end)")]
            Month_ContinuousFromEnd,

        #endregion Continuous
    }

    #endregion MonthFormat

    #region MonthlyGridlineFrequency

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MonthlyGridlineFrequency
    {
        /// <summary>
        /// EveryMonth is Every7Days (6) plus 1, giving 7; the others add 2 to 4, giving 8, 9 and
        /// 10. These match GridlineFrequency's numbers for the same names, so a cast through int
        /// keeps the meaning.
        /// </summary>
        [Description("Every month")]
        EveryMonth = (int)DailyGridlineFrequency.Every7Days + 1,
        [Description("Every quarter")]
        EveryQuarter = (int)DailyGridlineFrequency.Every7Days + 2,
        [Description("Every half year")]
        EveryHalfYear = (int)DailyGridlineFrequency.Every7Days + 3,
        [Description("Every year")]
        EveryYear = (int)DailyGridlineFrequency.Every7Days + 4,
    }

    #endregion MonthlyGridlineFrequency
}
