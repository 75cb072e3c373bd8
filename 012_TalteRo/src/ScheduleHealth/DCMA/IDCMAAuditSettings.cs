namespace TalteRo.ScheduleHealth.DCMA
{
    public interface IDCMAAuditSettings : IScheduleHealthSettings
    {
        CriticalPathSettings CriticalPathSettings { get; set; }

        /// <summary>
        /// Float threshold given in minutes.
        /// </summary>
        int HighTotalFloatMinutesDefinition { get; set; }
    }
}
