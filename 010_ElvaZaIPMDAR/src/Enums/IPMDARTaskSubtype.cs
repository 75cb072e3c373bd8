/*
 * Lists the four task subtypes, each with a Description label. Members are numbered 0 to 3 in the
 * order shown, so RISK_MITIGATION_TASK is the default.
 */
using System.ComponentModel;
using System.Threading.Tasks;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum IPMDARTaskSubtype
    {
        [Description("Risk Mitigation Task")]
        RISK_MITIGATION_TASK,
        [Description("Schedule Visibility Task")]
        SCHEDULE_VISIBILITY_TASK,
        [Description("Schedule Margin")]
        SCHEDULE_MARGIN,
        [Description("Contractual Milestone")]
        CONTRACTUAL_MILESTONE
    }
}
