/*
 * Base for dependency paths of directional path tasks that also record their trace direction.
 */
using MSProjectUtilities;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public abstract class DirectionalPathBase : DependencyPathBase<DirectionalPathTask>
    {
        public MSPDependencyDirection Direction { get; protected set; }
    }
}
