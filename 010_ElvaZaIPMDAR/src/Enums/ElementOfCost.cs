/*
 * Lists the four elements of cost, each with a Description label. LABOR is 0 and so is the default
 * value.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum ElementOfCost
    {
        [Description("Labor")]
        LABOR,
        [Description("Material")]
        MATERIAL,
        [Description("Other Direct Costs")]
        OTHER_DIRECT_COSTS,
        [Description("Subcontract")]
        SUBCONTRACT
    }
}
