/*
 * Resolves the two ends of a Project task dependency according to the direction being traced, and
 * shows a warning dialog about out-of-sequence dependencies. A caller walking a path passes the
 * direction it is tracing. The helper returns the end that lies on the path and the neighbouring
 * end. If the neighbour is an external placeholder, it asks the integrated project helper for the
 * real source task instead.
 */
using System.Threading.Tasks;
using MSP = Microsoft.Office.Interop.MSProject;
using SSTTools = MSProjectUtilities;

namespace TalteRo.DependencyAnalysis
{
    public static class DependencyPathHelper
    {
        #region Internal Methods
        internal static void GetDependencyTasks(MSP.TaskDependency dep, SSTTools.MSPDependencyDirection depDir, SSTTools.MultiProject.IMSPIntegratedProjectHelper mph, out MSP.Task pathTask, out MSP.Task depdendencyTask)
        {
            // Tracing predecessors makes the link's successor end (To) the path task and its
            // predecessor end (From) the neighbour; tracing successors swaps the two.
            if (depDir == SSTTools.MSPDependencyDirection.Predecessor)
            {
                pathTask = dep.To;
                depdendencyTask = dep.From;
            }
            else
            {
                pathTask = dep.From;
                depdendencyTask = dep.To;
            }

            // An external task stands in for a task in another project, so the helper is asked for
            // the real source. If the helper returns null, the placeholder stays as the result.
            if (depdendencyTask.ExternalTask)
            {
                var externalDep = mph.GetExternalDependencySourceTask(dep, (depDir == SSTTools.MSPDependencyDirection.Predecessor));
                if (externalDep != null) depdendencyTask = externalDep;
            }
        }
        #endregion
        #region Display Message
        public static void DisplayOutOfSequenceDependenciesMessage()
        {
            System.Windows.Forms.MessageBox.Show("WARNING: This schedule contains Out of Sequence Dependencies. As a result, Driving Slack values calculated may be abnormal.\n\nBRASATEC strongly recommends correcting these issues to properly analyze dependencies within the schedule. You can use the Integrity Audits tool and Dependency Tracer to identify and correct OOS conditions.", "BRASATEC Tools",
                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
        }
        #endregion
    }
}
