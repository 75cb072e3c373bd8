/*
 * Lists the schedule constraint kinds a task can carry, each with a Description label. Members are
 * numbered 0 through 14 in the order shown, so START_NO_EARLIER_THAN is the default and OTHER is
 * 14.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TaskConstraintType
    {
        [Description("Start No Earlier Than")]
        START_NO_EARLIER_THAN,
        [Description("Finish No Earlier Than")]
        FINISH_NO_EARLIER_THAN,
        [Description("Start No Later Than")]
        START_NO_LATER_THAN,
        [Description("Finish No Later Than")]
        FINISH_NO_LATER_THAN,
        [Description("Must Start On")]
        MUST_START_ON,
        [Description("Must Finish On")]
        MUST_FINISH_ON,
        [Description("As Late As Possible")]
        AS_LATE_AS_POSSIBLE,
        /// <summary>
        /// The four Should values are separate from the hard limits above them, so code that maps
        /// constraints by value must handle each set.
        /// </summary>
        [Description("Should Start No Later Than")]
        SHOULD_START_NO_LATER_THAN,
        [Description("Should Finish No Later Than")]
        SHOULD_FINISH_NO_LATER_THAN,
        [Description("Should Start On")]
        SHOULD_START_ON,
        [Description("Should Finish On")]
        SHOULD_FINISH_ON,
        /// <summary>
        /// The two leveling delays and DEADLINE are listed with the constraints even though they
        /// are not date limits of the Start or Finish kind.
        /// </summary>
        [Description("Resource Leveling Start Delay")]
        RESOURCE_LEVELING_START_DELAY,
        [Description("Resource Leveling Finish Delay")]
        RESOURCE_LEVELING_FINISH_DELAY,
        [Description("Deadline")]
        DEADLINE,
        [Description("Other")]
        OTHER
    }
}
