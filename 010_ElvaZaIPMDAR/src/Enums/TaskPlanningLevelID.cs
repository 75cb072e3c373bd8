/*
 * Lists the planning levels from Summary Level Planning Package down to Activity. They are
 * numbered 0 to 4, so comparing values as integers follows the listed order.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TaskPlanningLevelID
    {
        [Description("Summary Level Planning Package")]
        SUMMARY_LEVEL_PLANNING_PACKAGE,
        [Description("Control Account")]
        CONTROL_ACCOUNT,
        [Description("Planning Package")]
        PLANNING_PACKAGE,
        [Description("Work Package")]
        WORK_PACKAGE,
        [Description("Activity")]
        ACTIVITY
    }
}
