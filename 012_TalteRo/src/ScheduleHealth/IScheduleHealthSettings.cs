/*
 * Base settings for health checks: whether inactive tasks are excluded, whether an exclusion flag
 * field is honoured, and the operation scope.
 */
using CyraVik.Common.Settings;

namespace TalteRo.ScheduleHealth
{
    public interface IScheduleHealthSettings
    {
        Microsoft.Office.Interop.MSProject.PjField ExclusionFlagField { get; set; }
        bool ExcludeInactiveTasks { get; set; }
        bool ObserveExclusionFlag { get; set; }
        MSProjectUtilities.OperationOption RunFor { get; set; }
    }
}
