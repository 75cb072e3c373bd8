/*
 * Holds the quarter label formats without GFQ or fiscal members, and the quarterly gridline
 * frequencies. QuarterFormat is numbered implicitly 0–8. QuarterlyGridlineFrequency starts one
 * past MonthlyGridlineFrequency.EveryMonth, giving 8, 9 and 10, the numbers GridlineFrequency uses
 * for these names.
 */
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region QuarterFormat

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum QuarterFormat
    {
        #region Calendar

            [Description("Q#")]
            Q_Num,

            [Description("Q#-yy")]
            Q_Num_yy,

            [Description("Q#-yyyy")]
            Q_Num_yyyy,

        #endregion Calendar

        #region Continuous

            /// <summary>
            /// Takes 3 because it follows Q_Num_yyyy. TimelineIncrementFormat has Q_Num at 9 and
            /// this name at 20, so no single offset maps QuarterFormat onto it the way 9 does for
            /// USAQuarterFormat.
            /// </summary>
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

       #endregion Continuous
    }

    #endregion QuarterFormat

    #region QuarterlyGridlineFrequency

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum QuarterlyGridlineFrequency
    {
        [Description("Every quarter")]
        EveryQuarter = (int)MonthlyGridlineFrequency.EveryMonth + 1,
        [Description("Every half year")]
        EveryHalfYear = (int)MonthlyGridlineFrequency.EveryMonth + 2,
        [Description("Every year")]
        EveryYear = (int)MonthlyGridlineFrequency.EveryMonth + 3,
    }

    #endregion QuarterlyGridlineFrequency
}
