/*
 * Two enums list the ways a year label can be shown. Each member's Description attribute holds its
 * display text, and each enum is marked with EnumDescriptionTypeConverter as its type converter.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace FentaLin.Timeline
{
    /// <summary>
    /// USAYearFormat has every YearFormat choice plus two fiscal-year forms, FY yy and FY yyyy.
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum USAYearFormat
    {
        [Description("yyyy")] yyyy,
        [Description("FY yy")] FY_yy,
        [Description("FY yyyy")] FY_yyyy,
        /// <summary>
        /// From start counts upward from the first year, while From end counts down so the last
        /// year is 1.
        /// </summary>
        [Description("Y1,Y2,Y3,Y4... (From start)")] Y_ContinuousFromStart,
        [Description("Yr 1,Yr 2,Yr 3,Yr 4... (From start)")] Yr_ContinuousFromStart,
        [Description("Year 1,Year 2,Year 3,Year 4... (From start)")] Year_ContinuousFromStart,
        [Description("Y4,Y3,Y2,Y1... (From end)")] Y_ContinuousFromEnd,
        [Description("Yr 4,Yr 3,Yr 2,Yr 1... (From end)")] Yr_ContinuousFromEnd,
        [Description("Year 4,Year 3,Year 2,Year 1... (From end)")] Year_ContinuousFromEnd,
    }
    /// <summary>
    /// Members with the same name have different integer values in the two enums. For example,
    /// Y_ContinuousFromStart is 3 here in USAYearFormat but 1 in YearFormat, so casting between the
    /// enums by number changes the meaning.
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum YearFormat
    {
        [Description("yyyy")] yyyy,
        [Description("Y1,Y2,Y3,Y4... (From start)")] Y_ContinuousFromStart,
        [Description("Yr 1,Yr 2,Yr 3,Yr 4... (From start)")] Yr_ContinuousFromStart,
        [Description("Year 1,Year 2,Year 3,Year 4... (From start)")] Year_ContinuousFromStart,
        [Description("Y4,Y3,Y2,Y1... (From end)")] Y_ContinuousFromEnd,
        [Description("Yr 4,Yr 3,Yr 2,Yr 1... (From end)")] Yr_ContinuousFromEnd,
        [Description("Year 4,Year 3,Year 2,Year 1... (From end)")] Year_ContinuousFromEnd,
    }
}
