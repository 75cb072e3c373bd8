/*
 * Finds a task's expected resume date after a status date, tests whether a task counts as normal
 * (non-null, not external, active, and optionally not a summary), and gathers the dependencies
 * that link a set of tasks to tasks outside it. GetTasksDependencies collects each task's
 * predecessor or successor links, passes them to RemoveIntraTaskDependencies to drop links between
 * tasks in the set, then keeps one link per outside task.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using System.Windows.Forms;
using System.Collections;
using MSProjectUtilities.MultiProject;

namespace MSProjectUtilities
{
    public static partial class MSPTaskUtilities
    {
        /// <param name="t">Task in progress</param>
        /// <param name="cal">PMO VERSION vs Earned Value version</param>
        public static DateTime? GetExpectedResumeDate(Task t, DateTime statusDate, Calendar cal = null)
        { 
            // Tasks that are not in progress get null.
            if (t.IsInProgress())
            {
                if (cal == null)
                {
                    cal = t.TaskCalendar();
                }

                Microsoft.Office.Interop.MSProject.Application objApp = t.GetApplication();
                // Project's DateAdd counts the duration in working minutes on the given calendar,
                // so this moves the status date forward by one working minute.
                DateTime nextDay = objApp.DateAdd(statusDate, 1, cal);

                // Only the day-of-month numbers are compared here. If that one minute crossed into
                // another day, the result is stepped back one working minute on the same calendar.
                if (nextDay.Day != statusDate.Day)
                {
                    nextDay = objApp.DateSubtract(nextDay, 1, cal);
                }

                return nextDay;              
            }

            return null;
        }

        public static bool IsTaskNormal(Task t)
        {
            if (t == null)
            {
                return false;
            }

            if (t.ExternalTask)
            {
                return false;
            }

            // External and inactive tasks are rejected the same way as a null task.
            if (!t.IsActive())
            {
                return false;
            }

            return true;

        }

        public static bool IsTaskNormalNonSummary(Task t)
        {
            if (t == null)
            {
                return false;
            }

            // This check on summary tasks is the only difference from IsTaskNormal.
            if(t.Summary)
            {
                return false;
            }

            if (t.ExternalTask)
            {
                return false;
            }

            if (!t.IsActive())
            {
                return false;
            }

            return true;
        }


        public static TaskDependency[] GetTasksDependencies(Microsoft.Office.Interop.MSProject.Tasks tsks, MSPDependencyDirection depCat, IMSPIntegratedProjectHelper mph)
        {
            List<TaskDependency> deps = new List<TaskDependency>();
            if (tsks != null)
            {
                foreach (Task t in tsks)
                {
                    if (depCat == MSPDependencyDirection.Predecessor)
                    {
                        deps.AddRange(t.PredecessorDependencies(mph));
                    }
                    else
                    {
                        deps.AddRange(t.SuccessorDependencies(mph));
                    }
                }

                // Links whose far end is one of the tasks in the set are removed before grouping,
                // so grouping only sees outside tasks.
                deps = RemoveIntraTaskDependencies(tsks, deps.ToArray(), depCat, mph).ToList();


                if (depCat == MSPDependencyDirection.Predecessor)
                {
                    // Predecessor links are grouped by the UID of their From task and the first
                    // link is kept. For example, if tasks A and B both have outside predecessor X,
                    // only A's link to X remains.
                    deps = deps.GroupBy(tDep => { return mph.GetTaskUID(tDep.From); }).Select(tDeps => { return tDeps.First(); }).ToList();
                }
                else
                {
                    // Successor links are grouped by their To task and the last link is kept.
                    deps = deps.GroupBy(tDep => { return mph.GetTaskUID(tDep.To); }).Select(tDeps => { return tDeps.Last(); }).ToList();
                }
            }

            // When the task collection is null, the result is an empty array.
            return deps.ToArray();
        }

        


        /// <summary>
        /// Remove WITHIN task deps (i.e. Change Control pointing at a Deliverable, say its collecting Impacts)
        /// </summary>
        public static TaskDependency[] RemoveIntraTaskDependencies(Microsoft.Office.Interop.MSProject.Tasks tsks, TaskDependency[] deps, MSPDependencyDirection depCat, IMSPIntegratedProjectHelper mph)
        {
            List<TaskDependency> depsReturn = new List<TaskDependency>();
            if (deps != null)
            {
                depsReturn = deps.ToList();
                // The loop runs over this copy so that depsReturn can be changed while it is
                // enumerated.
                List<TaskDependency> taskDepsCopy = depsReturn.ToList();

                // This holds the UniqueIDs of the tasks in the set. A link is removed when the UID
                // of its far end is in this set.
                IEnumerable<int> intraTaskChecker = tsks.ToArray().Select(t => { return t.UniqueID; });

                foreach (TaskDependency d in taskDepsCopy)
                {

                    try
                    {
                        bool goRemove;
                        if (depCat == MSPDependencyDirection.Predecessor)
                        {
                            goRemove = intraTaskChecker.Contains(mph.GetTaskUID(d.From));
                        }
                        else
                        {
                            goRemove = intraTaskChecker.Contains(mph.GetTaskUID(d.To));
                        }

                        if (goRemove)
                        {
                            depsReturn.Remove(d);
                        }
                    }
                    catch (Exception)
                    {
                        // If looking up the UID fails, the link is kept and the loop moves on to
                        // the next one.
                        continue;
                    }


                }
            }

            // A null deps argument yields an empty array.
            return depsReturn.ToArray();
        }
    }
}
