namespace TalteRo.ScheduleHealth
{
    /// <summary>The settings of the original audit macros, read once to seed the new settings.</summary>
    public enum OriginalSSIAuditRegistrySetting
    {
        IncludeInactiveTasks,
        ObserveExclusionFlag,
        IncludeMilestones,
        IncludeTasksNotBaselined,
        RunFor,
        ErrorLogField,
        ExclusionField,
        UseMSPCriticalPath
    }
}
