/*
 * Setting keys; each of the 12 names matches a property of ITraceToolsSettings.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum TraceToolsSetting
    {
        TracePathOption,
        DisplayOption,
        IgnoreConstraints,
        SeparateParallelPaths,
        PathSlackToleranceValue,
        DrivingSlackLogField,
        TraceLogField,
        ExcludeCompletedTasks,
        GetAllDependencies,
        SecondaryPathSettings,
        TertiaryPathSettings,
        ClearPriorLogs
    }
}
