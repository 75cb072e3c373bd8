/*
 * How ITraceToolsSettings.DisplayOption shows a path: waterfall or summaries.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum TracePathDisplayOption
    {
        Waterfall,
        Summaries
    }
}
