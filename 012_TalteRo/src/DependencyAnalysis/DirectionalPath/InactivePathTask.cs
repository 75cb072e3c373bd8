/*
 * Pairs an inactive MS Project task with the unique ID that the integrated project helper reports
 * for it, built through FromTask.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class InactivePathTask
    {
        public int UniqueID { get; set; }
        public Task InactiveTask { get; set; }
        public static InactivePathTask FromTask(Task inactiveTask, IMSPIntegratedProjectHelper mph)
        {
            return new InactivePathTask() { InactiveTask = inactiveTask, UniqueID = mph.GetTaskUID(inactiveTask) };
        }
    }
}
