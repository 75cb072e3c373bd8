/*
 * Describes the timeline gridline settings and the frequency enums they choose from.
 * GridlineFrequency is the full list. The hourly, daily, monthly and quarterly enums are subsets
 * whose values are chained off one another, so a cast through int from any of them reaches the
 * same-named GridlineFrequency member. The chain runs hourly 0–3, daily 4–6 and monthly 7–10, and
 * the quarterly enum reuses 8–10.
 */
using PPT = Microsoft.Office.Interop.PowerPoint;
using BRASATECShapeStyles = FentaLin.ShapeStyles;
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region ISSITimelineGridSettings

    /// <summary>
    /// ISSITimelineSettings holds one of these as its GridlineSettings.
    /// </summary>
    public interface ISSITimelineGridSettings
    {
        #region Properties

        GridlineFrequency Frequency { get; set; }

        float GridHeight { get; set; }

        int GridlineColorRGB { get; set; }

        bool HasGrid { get; set; }

        #endregion Properties
    }

    #endregion ISSITimelineGridSettings

    #region HourlyGridlineFrequency

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum HourlyGridlineFrequency
    {
        [Description("Every hour")]
        EveryHour,
        [Description("Every 3 hours")]
        Every3Hours,
        [Description("Every 6 hours")]
        Every6Hours,
        [Description("Every 12 hours")]
        Every12Hours,
    }

    #endregion HourlyGridlineFrequency

    #region DailyGridlineFrequency

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum DailyGridlineFrequency
    {
        /// <summary>
        /// Starts just after the hourly range: Every12Hours is 3, so EveryDay is 4, Every5Days is 5
        /// and Every7Days is 6. An hourly member added after Every12Hours would share a number with
        /// EveryDay unless this base moves too.
        /// </summary>
        [Description("Every day")]
        EveryDay = (int)HourlyGridlineFrequency.Every12Hours + 1,
        [Description("Every 5 days")]
        Every5Days = (int)HourlyGridlineFrequency.Every12Hours + 2,
        [Description("Every 7 days")]
        Every7Days = (int)HourlyGridlineFrequency.Every12Hours + 3,
    }

    #endregion DailyGridlineFrequency

    #region GridlineFrequency

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum GridlineFrequency
    {
        [Description("Every hour")]
        EveryHour = (int)HourlyGridlineFrequency.EveryHour,
        [Description("Every 3 hours")]
        Every3Hours = (int)HourlyGridlineFrequency.Every3Hours,
        [Description("Every 6 hours")]
        Every6Hours = (int)HourlyGridlineFrequency.Every6Hours,
        [Description("Every 12 hours")]
        Every12Hours = (int)HourlyGridlineFrequency.Every12Hours,
        [Description("Every day")]
        EveryDay = (int)DailyGridlineFrequency.EveryDay,
        [Description("Every 5 days")]
        Every5Days = (int)DailyGridlineFrequency.Every5Days,
        [Description("Every 7 days")]
        Every7Days = (int)DailyGridlineFrequency.Every7Days,
        /// <summary>
        /// EveryMonth is 7, that is Every7Days (6) plus 1. The next three add 1 to 3 to it, giving
        /// 8, 9 and 10, the numbers MonthlyGridlineFrequency and QuarterlyGridlineFrequency also
        /// use for these names.
        /// </summary>
        [Description("Every month")]
        EveryMonth = (int)MonthlyGridlineFrequency.EveryMonth,
        [Description("Every quarter")]
        EveryQuarter = (int)MonthlyGridlineFrequency.EveryMonth + 1,
        [Description("Every half year")]
        EveryHalfYear = (int)MonthlyGridlineFrequency.EveryMonth + 2,
        [Description("Every year")]
        EveryYear = (int)MonthlyGridlineFrequency.EveryMonth + 3,
    }

    #endregion GridlineFrequency
}
