/*
 * Lists the sixteen DCMA audit checks. Each member carries readable text in a Description
 * attribute, and conversion of the enum goes through EnumDescriptionTypeConverter. Declaration
 * order sets the underlying values from 0 to 15, so inserting or moving a member shifts every
 * later value.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace TalteRo.ScheduleHealth.DCMA
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum DCMAAuditType
    {
        [Description("Missing Links")] MissingLinks,
        [Description("Negative Lag")] NegativeLag,
        [Description("Positive Lag")] PositiveLag,
        [Description("Start-to-Finish Dependencies")] StartToFinishDependencies,
        [Description("SS or FF Dependencies")] SSorFFDependencies,
        [Description("Finish-to-Start Dependencies")] FinishToStartDependencies,
        [Description("Hard Constraints")] HardConstraints,
        [Description("High Total Float")] HighTotalFloat,
        [Description("Negative Float")] NegativeFloat,
        [Description("High Baseline Duration")] HighBaselineDuration,
        [Description("Invalid Dates")] InvalidDates,
        [Description("No Work or Cost")] NoWorkOrCost,
        [Description("Late to Baseline Finish")] LateToBaselineFinish,
        /// <summary>
        /// CriticalPathTest pairs with IFourteenPointAuditor.RunCriticalPathTest, which works on a
        /// TracePath rather than on a single task or dependency.
        /// </summary>
        [Description("Critical Path Test")] CriticalPathTest,
        [Description("Critical Path Length Index")] CriticalPathLengthIndex,
        [Description("Baseline Execution Index")] BaselineExecutionIndex
    }
}
