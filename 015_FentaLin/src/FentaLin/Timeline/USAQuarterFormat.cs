/*
 * Lists the calendar, GFQ, fiscal and continuous quarter formats in the same order as the quarter
 * range of TimelineIncrementFormat. The calendar, GFQ and fiscal members count implicitly from 0
 * to 10. Each continuous member is set to its namesake minus TimelineIncrementFormat.Q_Num, so
 * every value here is 9 below the matching TimelineIncrementFormat member.
 */
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region USAQuarterFormat

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum USAQuarterFormat
    {
        #region Calendar

            [Description("Q#")]
            Q_Num,

            [Description("Q#-yy")]
            Q_Num_yy,

            [Description("Q#-yyyy")]
            Q_Num_yyyy,

        #endregion Calendar

        #region USA

            [Description("GFQ#")]
            GFQ_Num,

            [Description("GFQ#-yy")]
            GFQ_Num_yy,

            [Description("GFQ#-yyyy")]
            GFQ_Num_yyyy,

        #endregion USA

        #region Fiscal

            [Description("Q#-FYyy")]
            Q_Num_FYyy,

            [Description("Q#-FYyyyy")]
            Q_Num_FYyyyy,

            [Description("Q# (Fiscal)")]
            Q_Num_Fiscal,

            [Description("Q#-yy (Fiscal)")]
            Q_Num_yy_Fiscal,

            [Description("Q#-yyyy (Fiscal)")]
            Q_Num_yyyy_Fiscal,

        #endregion Fiscal

        #region Continuous

            /// <summary>
            /// In C#, subtracting two values of one enum type gives the underlying int, so this is
            /// 20 − 9 = 11. That equals what implicit counting after Q_Num_yyyy_Fiscal (10) would
            /// give, but it ties the value to TimelineIncrementFormat's positions rather than to
            /// this enum's own count.
            /// </summary>
            [Description(@"Q1,Q2,Q3,Q4... (From start)")]
            Q_ContinuousFromStart = TimelineIncrementFormat.Q_ContinuousFromStart - TimelineIncrementFormat.Q_Num,

            [Description(@"Qtr 1,Qtr 2,Qtr 3,Qtr 4... (From start)")]
            Qtr_ContinuousFromStart = TimelineIncrementFormat.Qtr_ContinuousFromStart - TimelineIncrementFormat.Q_Num,

            [Description(@"Quarter 1,Quarter 2,Quarter 3,Quarter 4... (From start)")]
            Quarter_ContinuousFromStart = TimelineIncrementFormat.Quarter_ContinuousFromStart - TimelineIncrementFormat.Q_Num,

            [Description(@"Q4,Q3,Q2,Q1... (From end)")]
            Q_ContinuousFromEnd = TimelineIncrementFormat.Q_ContinuousFromEnd - TimelineIncrementFormat.Q_Num,

            [Description(@"Qtr 4,Qtr 3,Qtr 2,Qtr 1... (From end)")]
            Qtr_ContinuousFromEnd = TimelineIncrementFormat.Qtr_ContinuousFromEnd - TimelineIncrementFormat.Q_Num,

            /// <summary>
            /// 25 − 9 = 16, the highest value in this enum.
            /// </summary>
            [Description(@"Quarter 4,Quarter 3,Quarter 2,Quarter 1... (From end)")]
            Quarter_ContinuousFromEnd = TimelineIncrementFormat.Quarter_ContinuousFromEnd - TimelineIncrementFormat.Q_Num,

        #endregion Continuous
    }

    #endregion USAQuarterFormat
}
