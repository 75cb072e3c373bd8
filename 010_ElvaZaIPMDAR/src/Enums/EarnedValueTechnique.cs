/*
 * Lists the earned value techniques a task can use, each with its display text in a Description
 * attribute. Members are numbered 0 through 9 in the order shown, so the default is
 * APPORTIONED_EFFORT.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum EarnedValueTechnique
    {
        [Description("Apportioned Effort")]
        APPORTIONED_EFFORT,
        [Description("Level of Effort")]
        LEVEL_OF_EFFORT,
        [Description("Milestone")]
        MILESTONE,
        /// <summary>
        /// The label keeps the slash form, such as 0/100, while the member name spells it out,
        /// because a C# identifier cannot contain a slash.
        /// </summary>
        [Description("0/100")]
        FIXED_0_100,
        [Description("100/0")]
        FIXED_100_0,
        [Description("X/Y")]
        FIXED_X_Y,
        [Description("Percent Complete")]
        PERCENT_COMPLETE,
        [Description("Standards")]
        STANDARDS,
        [Description("Units")]
        UNITS,
        [Description("Other Discrete")]
        OTHER_DISCRETE
    }
}
