/*
 * Lists the four task types, each with a Description label. ACTIVITY is 0 and so is the default
 * value.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum IPMDARTaskType
    {
        [Description("Activity")]
        ACTIVITY,
        [Description("Milestone")]
        MILESTONE,
        [Description("Summary")]
        SUMMARY,
        [Description("Hammock")]
        HAMMOCK
    }
}
