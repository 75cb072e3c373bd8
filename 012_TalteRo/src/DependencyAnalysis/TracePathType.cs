/*
 * Which path level IFocusPointTaskPath.PathType refers to, or All.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum TracePathType
    {
        Primary,
        Secondary,
        Tertiary,
        All
    }
}
