/*
 * Per-item checks of the DCMA fourteen-point audit. Each Audit method inspects one dependency or
 * one task and returns an AuditedItemResult, and thresholds and the baseline are passed in as
 * arguments. The critical path test is the exception: it takes a traced path and returns its own
 * CriticalPathTestResult.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System.Threading.Tasks;
using TalteRo.DependencyAnalysis;

namespace TalteRo.ScheduleHealth.DCMA
{
    public interface IFourteenPointAuditor
    {
        AuditedItemResult AuditForDependencyWithNegativeLag(TaskDependency tDep);

        AuditedItemResult AuditForDependencyWithPositiveLag(TaskDependency tDep);

        AuditedItemResult AuditForNonFSDependencyType(TaskDependency tDep);

        AuditedItemResult AuditForSFDependencyType(TaskDependency tDep);

        AuditedItemResult AuditForSSorFFDependencyType(TaskDependency tDep);

        AuditedItemResult AuditForHardConstraints(Microsoft.Office.Interop.MSProject.Task t);

        /// <summary>
        /// highDurationDefinition is a plain int; the settings keep the matching
        /// HighBaselineDurationMinutesDefinition, which is expressed in minutes.
        /// </summary>
        AuditedItemResult AuditForHighBaselineDuration(Microsoft.Office.Interop.MSProject.Task t, int highDurationDefinition, MSPBaseline bl);

        /// <summary>
        /// The settings hold this threshold as HighTotalFloatMinutesDefinition, which is also in
        /// minutes.
        /// </summary>
        AuditedItemResult AuditForHighTotalSlack(Microsoft.Office.Interop.MSProject.Task t, int highDurationDefinition);

        AuditedItemResult AuditForInvalidDates(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditForMissingLinks(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditForNegativeTotalSlack(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditForMissingBaselineFinish(Microsoft.Office.Interop.MSProject.Task t, MSPBaseline bl);

        AuditedItemResult AuditForNoWorkAndCost(Microsoft.Office.Interop.MSProject.Task t);

        CriticalPathTestResult RunCriticalPathTest(TracePath tp);
    }
}
