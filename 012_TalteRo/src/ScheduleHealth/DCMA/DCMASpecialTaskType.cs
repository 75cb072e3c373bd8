/*
 * Four special task kinds that DCMA settings define and can exclude from audits, each with
 * readable display text.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace TalteRo.ScheduleHealth.DCMA
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum DCMASpecialTaskType
    {
        [Description("Level-of-Effort (LOE)")] LOE,
        [Description("Schedule Visibility Task (SVT)")] SVT,
        [Description("Schedule Margin")] ScheduleMargin,
        [Description("Planning Package")] PlanningPackage
    }
}
