/*
 * Trace direction used by ITraceToolsSettings.TracePathOption; Predecessors is 0.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum PathDirection
    {
        Predecessors,
        Successors
    }
}
