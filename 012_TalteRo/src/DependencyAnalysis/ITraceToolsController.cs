/*
 * Runs trace analysis, optionally for the last ran task, and tracks whether the user has used the
 * trace tools.
 */
namespace TalteRo.DependencyAnalysis
{
    public interface ITraceToolsController
    {
        TraceAnalysisResult RunTraceAnalysis(bool RunLastRanTask = false);

        void TurnOffNearPaths();

        bool HasUserUsedTraceTools();

        void SetHasUsedTraceToolsToTrue();
        
    }
}
