/*
 * A dependency link between two connecting-path tasks, printed as "From - To".
 */
namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathDependency : PathDependencyBase<ConnectingPathTask>
    {
        public override string ToString()
        {
            return $"{From} - {To}";
        }
    }
}
