/*
 * Lists the timeline layouts, numbered 0 to 7 from year down to hour. Combined layouts such as
 * Quarterly & Monthly sit between their two single-unit neighbours.
 */
using System.ComponentModel;

namespace FentaLin.Timeline
{
    #region TimelineFormat

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TimelineFormat
    {
        [Description("Yearly")]
        Yearly = 0,
        [Description("Quarterly")]
        Quarterly = 1,
        [Description("Quarterly & Monthly")]
        QuarterlyAndMonthly = 2,
        [Description("Monthly")]
        Monthly = 3,
        [Description("Monthly & Daily")]
        MonthlyAndDaily = 4,
        [Description("Daily")]
        Daily = 5,
        [Description("Daily & Hourly")]
        DailyAndHourly = 6,
        [Description("Hourly")]
        Hourly = 7,
    }

    #endregion TimelineFormat
}
