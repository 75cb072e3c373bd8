/*
 * The ten built-in integrity audits, each with readable text in a Description attribute and
 * conversion through EnumDescriptionTypeConverter. Three compare child and parent baseline dates,
 * cost and work, and two check dependency sequence against either the current schedule or the
 * baseline.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace TalteRo.ScheduleHealth.Integrity
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum BRASATECBuiltInAuditType
    {
        [Description("Dangling Start")] DanglingStart,
        [Description("Dangling Finish")] DanglingFinish,
        [Description("Invalid Status")] InvalidStatus,
        [Description("Unnecessary Constraints")] UnnecessaryConstraints,
        [Description("Dependency Out of Sequence Per Current Schedule")] DependencyOutOfSequencePerCurrentSchedule,
        [Description("Dependency Out of Sequence Per Baseline Plan")] DependencyOutOfSequencePerBaselinePlan,
        [Description("Out of Sync Child and Parent Baseline Dates")] OutOfSyncChildAndParentBaselineDates,
        [Description("Out of Sync Child and Parent Baseline Cost")] OutOfSyncChildAndParentBaselineCost,
        [Description("Out of Sync Child and Parent Baseline Work")] OutOfSyncChildAndParentBaselineWork,
        [Description("Physical % Complete Incorrect Per Cobra EV Method")] PhysicalPercentCompleteIncorrect
    }
}
