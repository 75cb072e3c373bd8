/*
 * Turns a Project task dependency into a flat record seen from one task's side, with the lag
 * rendered as text.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Utilities;

namespace MSProjectUtilities.Models
{
    public class AddedDependencyModel
    {
        public Microsoft.Office.Interop.MSProject.Task MainTask { get; set; }
        public Microsoft.Office.Interop.MSProject.Task DependencyTask { get; set; }
        public MSPDependencyDirection DependencyCategory { get; set; }
        public Microsoft.Office.Interop.MSProject.PjTaskLinkType DependencyType { get; set; }
        public string LagString { get; set; }
    
        /// <summary>
        /// For Predecessor, MainTask becomes dep.To and DependencyTask becomes dep.From, so
        /// DependencyTask is MainTask's predecessor. For any other direction the ends swap, making
        /// DependencyTask the successor of MainTask.
        /// </summary>
        public static AddedDependencyModel FromDependency(Microsoft.Office.Interop.MSProject.TaskDependency dep, MSPDependencyDirection depCat)
        {
            Microsoft.Office.Interop.MSProject.Task mainTask;
            Microsoft.Office.Interop.MSProject.Task madeTask;
            if (depCat == MSPDependencyDirection.Predecessor)
            {
                mainTask = dep.From;
                madeTask = dep.To;
            }
            else
            {
                mainTask = dep.To;
                madeTask = dep.From;
            }

            AddedDependencyModel result;
            result = new AddedDependencyModel
            {
                MainTask = madeTask,
                DependencyTask = mainTask,
                DependencyType = dep.Type,
                DependencyCategory = depCat
            };

            // The lag is formatted against the project of the task stored as MainTask. Any failure
            // in that conversion is swallowed, and LagString stays empty.
            string lagString = string.Empty;
            try
            {
                lagString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(dep.Lag, dep.LagType, madeTask.ProjectObject());
            }
            catch (System.Exception)
            {
            }

            result.LagString = lagString;
            return result;
        }
    }
}
