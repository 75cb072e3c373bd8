/*
 * DCMA audit settings adding critical-path options, a high total float threshold in minutes, and
 * task-type definitions for LOE, SVT, planning package and schedule margin tasks, matching the
 * four DCMASpecialTaskType kinds.
 */
namespace TalteRo.ScheduleHealth.DCMA
{
    public interface IDCMAAuditSettings : IScheduleHealthSettings
    {
        CriticalPathSettings CriticalPathSettings { get; set; }

        int HighTotalFloatMinutesDefinition { get; set; }

        MSProjectUtilities.Tasks.MSPTaskTypeDefinition LOETaskDefinition { get; set; }
        MSProjectUtilities.Tasks.MSPTaskTypeDefinition SVTTaskDefinition { get; set; }
        MSProjectUtilities.Tasks.MSPTaskTypeDefinition PlannningPackageTaskDefinition { get; set; }
        MSProjectUtilities.Tasks.MSPTaskTypeDefinition ScheduleMarginTaskDefinition { get; set; }
    }
}
