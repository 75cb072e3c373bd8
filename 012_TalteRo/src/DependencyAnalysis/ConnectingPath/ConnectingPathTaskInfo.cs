/*
 * Pairs a unique ID with a task dependency and a path task.
 */
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathTaskInfo
    {
        public int UniqueID { get; set; }
        public TaskDependency Dependency { get; set; }
        public Task PathTask { get; set; }
    }
}
