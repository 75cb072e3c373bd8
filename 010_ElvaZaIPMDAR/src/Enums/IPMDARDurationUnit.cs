/*
 * Lists the two duration units; DAYS is 0 and so is the default.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum IPMDARDurationUnit
    {
        [Description("Days")]
        DAYS,
        [Description("Hours")]
        HOURS
    }
}
