/*
 * Base for one link on a traced path. It pairs the Project dependency with each end as a Project
 * task, as a path-task wrapper and as a unique ID, plus the link's driving slack.
 */
using MSProjectUtilities.MultiProject;
using MSP = Microsoft.Office.Interop.MSProject;
using System;
using System.Threading.Tasks;

namespace TalteRo.DependencyAnalysis
{
    public abstract class PathDependencyBase<TTask> : IDisposable where TTask : IPathTask
    {

        #region Public Properties

        public MSP.TaskDependency MSPDependency { get; set; }
        public MSP.Task ToMSPTask { get; set; }
        public TTask To { get; set; }
        public int ToUID { get; set; }

        public MSP.Task FromMSPTask { get; set; }
        public TTask From { get; set; }
        public int FromUID { get; set; }
        public int DrivingSlack { get; set; }
        /// <summary>
        /// Only drops the two Project task references; the wrapper tasks, the IDs and the
        /// dependency object are left as they are.
        /// </summary>
        public void Dispose()
        {
            ToMSPTask = null;
            FromMSPTask = null;
        }

        public override string ToString()
        {
            return string.Format("{0} - {1}", From, To);
        }
        #endregion
    }
}
