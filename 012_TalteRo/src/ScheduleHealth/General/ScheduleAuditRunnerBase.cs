/*
 * Base for audit runners: it takes the project's tasks for a given option and keeps only those the
 * subclass's TaskIsUniversallyAuditable accepts.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System.Linq;

namespace TalteRo.ScheduleHealth.General
{
    public abstract class ScheduleAuditRunnerBase
    {
        protected MSProjectUtilities.MultiProject.IMSPIntegratedProjectHelper mph;

        #region Methods

        #region Protected Methods
        protected abstract bool TaskIsUniversallyAuditable(Task t);

        protected Task[] GetAuditableTaskArray(Project prj, OperationOption runForOption)
        {
            // ToArray runs the lazy Where at once, so the predicate is called once per task during
            // this call.
            return MSPTaskUtilities.GetTaskArray(prj, runForOption).Where(t => TaskIsUniversallyAuditable(t)).ToArray();
        }
        #endregion

        #endregion
    }
}
