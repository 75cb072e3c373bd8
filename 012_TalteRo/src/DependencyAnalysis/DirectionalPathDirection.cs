/*
 * Chooses predecessors, successors, or both for a directional path.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum DirectionalPathDirection
    {
        Predecessors,
        Successors,
        Both
    }
}
