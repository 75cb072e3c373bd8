/*
 * Names four cross-reference categories, each with a display label in a Description attribute.
 * Members are numbered from 0 in the order shown, so the default value is TaskSubtypes.
 */
using System.ComponentModel;
using System.Threading.Tasks;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum CrossReferenceType
    {
        [Description("Task Subtypes")]
        TaskSubtypes,
        [Description("Task Planning Level ID")]
        PlanningLevelID,
        [Description("Earned Value Technique")]
        EarnedValueTechnique,
        [Description("Element of Cost")]
        ElementOfCost
    }
}
