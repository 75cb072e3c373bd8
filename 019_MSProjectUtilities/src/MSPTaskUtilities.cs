/*
 * Reads the current selection of a running Microsoft Project application and reports on it: the
 * first selected task, the unique ID of the first selected task or resource depending on the view
 * type, and totals of remaining cost and remaining work over the selected non-summary tasks. Every
 * reader returns null or 0 when nothing is selected or a COM call throws, so a caller cannot tell
 * an error from an empty selection. A readability probe and a bulk finish-date adjuster complete
 * the set, and no state is kept between calls.
 */
using System;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;

namespace MSProjectUtilities
{
    public static partial class MSPTaskUtilities
    {
        /// <summary>
        /// Returns the first task of the active selection, or null when there is no selection or
        /// reading it throws.
        /// </summary>
        public static Task GetCurrentlySelectedTask()
        {
            Microsoft.Office.Interop.MSProject.Application PrjApp = MSPApplicationUtilities.GetMSPProjectApplication();
            Task SelectedTask = null;
            if (PrjApp.ActiveSelection != null)
            {
                try
                {
                    // Project collections start at index 1, so this is the first selected item; an
                    // empty selection throws here and the method returns null.
                    SelectedTask = PrjApp.ActiveSelection.Tasks[1];
                }
                catch (Exception exc)
                {
                    // no selected task
                }
            }
            return SelectedTask;
        }

        /// <summary>
        /// The view type decides whether the first selected task or the first selected resource is
        /// read. The result is 0 when Prj is null, when the view is of any other type, or when the
        /// read throws, so 0 means no UID was found.
        /// </summary>
        public static int GetCurrentlySelectedUID(Microsoft.Office.Interop.MSProject.Project Prj, ViewSingle activeView) 
        {
            int selUID = 0;
            if (Prj == null)
            {
                return selUID;
            }

            // The application is taken from the given project, so the selection read belongs to
            // that project's application instance.
            var PrjApp = Prj.GetApplication();
            
            if (activeView.Type == PjItemType.pjTaskItem)
            {

                try
                {
                    selUID = PrjApp.ActiveSelection.Tasks[1].UniqueID;
                  
                }
                catch (Exception exc)
                {
                    selUID = 0;
                }
            }
            else if(activeView.Type == PjItemType.pjResourceItem)
            {
                try
                {
                    selUID = PrjApp.ActiveSelection.Resources[1].UniqueID;

                }
                catch (Exception exc)
                {
                    selUID = 0;
                }
            }
            return selUID;
        }
        /// <summary>
        /// Calculates sum of task remaining cost for all selected tasks (where task summary == false)
        /// </summary>
        /// <returns>sum of remaining cost for selected tasks or 0 if something went wrong</returns>
        public static decimal GetSelectedTasksRemainingCost(Microsoft.Office.Interop.MSProject.Application PrjApplication)
        {
            decimal costSum = 0.0M;
            if(PrjApplication != null)
            {
                try
                {
                    if (PrjApplication.ActiveSelection != null && PrjApplication.ActiveSelection.Tasks != null && PrjApplication.ActiveSelection.Tasks.Count > 0)
                    {
                        // Summary tasks are skipped. For example, a selection of one summary task
                        // and two tasks with remaining costs of 100 and 50 gives 150.
                        costSum = PrjApplication.ActiveSelection.Tasks.ToArray().Where(t => t.Summary == false).Sum(t => (decimal)t.RemainingCost);
                    }
                }
                catch (Exception exc)
                {
                    costSum = 0.0M;
                }
            }

            return costSum;
        }
        /// <summary>
        /// Get remaining work for a selected tasks
        /// </summary>
        /// <returns>Selected tasks remaining work sum in hours, 0 - in case of error or no selected tasks</returns>
        public static double GetSelectedTasksRemainingWork(Microsoft.Office.Interop.MSProject.Application PrjApplication)
        {
            double duration = 0.0;

            if (PrjApplication != null)
            {
                try
                {
                    if (PrjApplication.ActiveSelection != null && PrjApplication.ActiveSelection.Tasks != null && PrjApplication.ActiveSelection.Tasks.Count > 0)
                    {
                        // Remaining work is held in minutes, so dividing by 60 gives hours. For
                        // example, tasks with 480 and 120 minutes sum to 8 + 2 = 10 hours.
                        duration = PrjApplication.ActiveSelection.Tasks.ToArray().Where(t => t.Summary == false).Sum(t => (double)(t.RemainingWork/60));
                    }
                }
                catch (Exception exc)
                {
                    duration = 0;
                }
            }

            return duration;
        }
        /// <summary>
        /// Checks if task is readable and not null
        /// </summary>
        /// <param name="t">task to be checked</param>
        /// <returns>true, if task is readable and not null, false - in other cases</returns>
        public static bool IsTaskReadable(Task t)
        {
            if (t != null)
            {
                try
                {
                    // read something to check
                    int uid = t.UniqueID;
                    return true;
                }
                catch (Exception exc)
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// Passes newFinish to each task in the order the collection enumerates them, and a null
        /// collection is ignored. Exceptions are not caught, so a throwing task stops the loop
        /// after earlier tasks have already been adjusted.
        /// </summary>
        public static void AdjustTasksFinishDates(Microsoft.Office.Interop.MSProject.Tasks tsks, DateTime newFinish)
        {
            if (tsks == null)
            {
                return;
            }

            foreach(Task t in tsks)
            {
                t.AdjustFinishDate(newFinish);
            }
        }
    }
}
