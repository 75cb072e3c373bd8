/*
 * Backward or forward; not the same type as DependencyAnalysis.PathDirection.
 */
namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public enum PathDirection
    {
        Backward,
        Forward
    }
}
