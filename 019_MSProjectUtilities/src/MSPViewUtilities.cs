using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities.Models;
using MSProjectUtilities.MultiProject;
using Prism.Ioc;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MSProjectUtilities
{
   
    public static class MSPViewUtilities
    {
        /// <summary>
        /// Add a set of tasks to the current view
        /// </summary>
        /// <param name="PrjTasks">the tasks to add</param>
        /// <param name="showSummaries">Whether to show the summaries</param>
        public static void AddTasksToCurrentView(IEnumerable<Task> PrjTasks,
                                                     bool showSummaries = true, IMSPIntegratedProjectHelper iph = null)
        {
            if (PrjTasks.Any())
            {
                List<string> uids = new List<string>();
                Application prjApp = PrjTasks.FirstOrDefault().GetApplication();

                // Selecting all rows collects the tasks already visible, so the new filter keeps
                // them and adds the given ones.
                prjApp.SelectAll();
                if (iph == null) iph = ContainerLocator.Container.Resolve<IMSPIntegratedProjectHelper>();

                foreach (Task tsk in prjApp.ActiveSelection.Tasks)
                {
                    uids.Add(iph.GetTaskUID(tsk).ToString());
                }

                foreach (Task tsk in PrjTasks)
                {
                    uids.Add(iph.GetTaskUID(tsk).ToString());
                }
                // The shared helper removes duplicates and the zero ID before the filter is
                // applied.
                FilterTaskViewForUniqueValues(prjApp, PjField.pjTaskUniqueID, uids, showSummaries);
            }
        }

        /// <summary>
        /// Add a set of tasks to the current view
        /// </summary>
        /// <param name="PrjTasks">the tasks to add</param>
        /// <param name="showSummaries">Whether to show the summaries</param>
        /// <param name="iph">the MSP Integrated Project Helper.</param>
        public static void FilterForTaskList(IEnumerable<Task> PrjTasks,
                                                     bool showSummaries = true, IMSPIntegratedProjectHelper iph = null)
        {
            if (PrjTasks.Any())
            {
                List<string> uids = new List<string>();
                Application prjApp = PrjTasks.FirstOrDefault().GetApplication();
                if (iph == null) iph = ContainerLocator.Container.Resolve<IMSPIntegratedProjectHelper>();

                // Unlike AddTasksToCurrentView, this keeps only the given tasks and drops whatever
                // was shown before.
                PrjTasks.ToList().ForEach(t => uids.Add(iph.GetTaskUID(t).ToString()));

                FilterTaskViewForUniqueValues(prjApp, PjField.pjTaskUniqueID, uids, showSummaries);
            }
        }

        /// <summary>
        /// See if the view is a task view
        /// </summary>
        /// <param name="ViewName">Name of the view to check</param>
        /// <param name="Prj">The project containing the view</param>
        /// <returns>true if it is a Task view</returns>
        public static bool IsViewATaskView(string ViewName, Project Prj)
        {
            bool retVal = false;
            foreach (string viewName in Prj.TaskViewList)
            {
                if (viewName == ViewName)
                {
                    retVal = true;
                    break;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Checks to see whether the given project has a normal Task view (i.e. Gantt Chart).
        /// </summary>
        /// <param name="prj">The given project to check.</param>
        /// <returns>True if the project has the normal Task view or False if it doesn't exist.</returns>
        public static bool IsActiveViewANormalTaskView(Project prj)
        {
            if (prj == null) return false;
            var activeView = prj.GetActiveView();
            if (activeView == null) return false;
            var screen = activeView.Screen;
            // Only the Gantt and task sheet screens count as normal task views.
            if (screen == PjViewScreen.pjGantt || screen == PjViewScreen.pjTaskSheet) return true;
            else return false;
        }

        /// <summary>
        /// See if the view is a resource usage view
        /// </summary>
        /// <param name="viewName">Name of the view to check</param>
        /// <param name="Prj">The project containing the view</param>
        /// <returns>true if it is a Resource Usage view</returns>
        public static bool IsViewAResourceUsageView(string viewName, Project Prj)
        {
            bool retVal = false;
            foreach (View view in Prj.Views)
            {
                if (view.Name == viewName)
                {
                    retVal = view.Screen == PjViewScreen.pjResourceUsage;
                    break;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Sets the first Normal Task View (Gantt Chart or Task Sheet in MSP) in the Project's View List.
        /// </summary>
        /// <param name="prj">The project.</param>
        public static void ApplyFirstNormalTaskView(Project prj) =>
            ApplyFirstView(prj,
                           PjItemType.pjTaskItem,
                           new HashSet<PjViewScreen> { PjViewScreen.pjGantt, PjViewScreen.pjTaskSheet });

        /// <summary>
        /// Sets the first Resource Sheet View in the Project's View List.
        /// </summary>
        /// <param name="prj">The project.</param>
        public static void ApplyFirstResourceSheetView(Project prj) =>
            ApplyFirstView(prj,
                             PjItemType.pjResourceItem,
                             new HashSet<PjViewScreen> { PjViewScreen.pjResourceSheet });

        /// <summary>
        /// Sets the first particular view in the Project's View List with the allowed types and screens.
        /// </summary>
        /// <param name="prj">The project.</param>
        /// <param name="itemType">The view test type.</param>
        /// <param name="allowedScreens">The view test screens.</param>
        private static void ApplyFirstView(Project prj, PjItemType itemType, HashSet<PjViewScreen> allowedScreens)
        {
            if (prj == null) return;
            var views = prj.Views;
            if (views == null) return;
            foreach (View v in views)
            {
                // Views are checked in collection order, and only the first match is applied; with
                // no match the view is left unchanged.
                if (v.Type == itemType)
                {
                    var screen = v.Screen;
                    if (allowedScreens.Contains(screen))
                    {
                        v.Apply();
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Action code to Show All.
        /// </summary>
        /// <param name="prj">The project.</param>
        /// <param name="clearGroup">If true then also clear the group.</param>
        /// <param name="viewInfo">The view information for this project.</param>
        public static void RunShowAll(Project prj, bool clearGroup, MSPViewSingleInfo viewInfo)
        {
            if (prj == null) return;
            Application prjApp = prj.GetApplication();
            // Summaries are shown before sorting and outline expansion, so those steps act on
            // every row.
            if (viewInfo.CanHideCollapsableItems) prjApp.SummaryTasksShow(true);
            string fieldName = string.Empty;
            if (viewInfo.CanSort)
            {
                if (viewInfo.ViewObj.Type == PjItemType.pjTaskItem) fieldName = prjApp.FieldConstantToFieldName(PjField.pjTaskID);
                if (viewInfo.ViewObj.Type == PjItemType.pjResourceItem) fieldName = prjApp.FieldConstantToFieldName(PjField.pjResourceID);
            }
            // Sorts by ID only when the view can sort and is a task or resource view.
            if (!string.IsNullOrWhiteSpace(fieldName)) prjApp.Sort(fieldName, true, Type.Missing, Type.Missing, Type.Missing, Type.Missing, false);
            if (viewInfo.HasCollapsableItems)
            {
                var scrn = viewInfo.ViewObj.Screen;
                // Selects all rows before expanding the outline in resource usage views, or when
                // the plan has subprojects; network diagrams never do this.
                if (scrn != PjViewScreen.pjNetworkDiagram
                    && (scrn == PjViewScreen.pjResourceUsage
                    || prj.Subprojects.Count > 0)) prjApp.SelectAll();
                prjApp.OutlineShowAllTasks();
            }
            if (viewInfo.CanFilter) prjApp.FilterClear();

            if (clearGroup && viewInfo.CanGroup) prjApp.GroupClear();
        }

        /// <summary>
        /// This performs several actions to set the lists so that all tasks
        /// are showing and grouping and filtering is cleared.
        /// WARNING. THIS METHOD HONES IN ON THE ACTIVE TASK.
        /// This will adjust the Subproject Info View since it's constructed.
        /// </summary>
        /// <param name="Prj">The Project to test for the views</param>
        /// <param name="ClearGroupView">Optional, Clear the grouped view.</param>
        public static void ShowAll(Project Prj, bool ClearGroupView = false)
        {
            if (Prj == null) return;

            Application prjApp = Prj.GetApplication();
            // The active window is switched before the active view is read, so the view info below
            // matches the window that will be changed.
            prjApp.WindowActivate(Type.Missing, Type.Missing, true);
            var viewInfo = new MSPViewSingleInfo(Prj.GetActiveView());
            // Kept so the selection can be restored after filters and groups are cleared; 0 means
            // nothing to restore.
            var origUID = MSPTaskUtilities.GetCurrentlySelectedUID(Prj, viewInfo.ViewObj);

            prjApp.OptionsViewEx(
                DisplaySummaryTasks: true,
                DisplayOutlineNumber: true);

            RunShowAll(Prj, ClearGroupView, viewInfo);

            // Find the Task we were last on if possible and retivate it.
            if (origUID == 0 || !viewInfo.HasTable) return;
            try
            {
                // Resource views are searched by resource unique ID, task views by task unique ID.
                PjField TaskFieldtoLookIn = (viewInfo.ViewObj.Type == PjItemType.pjTaskItem) ? PjField.pjTaskUniqueID : PjField.pjResourceUniqueID;
                string FindTaskField = prjApp.FieldConstantToFieldName(TaskFieldtoLookIn);
                prjApp.FindEx(FindTaskField, "equals", origUID, Type.Missing, Type.Missing, TaskFieldtoLookIn, PjComparison.pjCompareEquals);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// This function will set the auto filter to a set of specific values. 
        /// It can filter on multiple values at a time.
        /// </summary>
        /// <param name="prjApp">The project to filter</param>
        /// <param name="filterField">Field to filter on, use LookupField for writting the string</param>
        /// <param name="values">The List of values to filter to.</param>
        /// <param name="showSummaries">Should the summary tasks be showing, true by default.</param>
        public static void FilterTaskViewForUniqueValues(Application prjApp, PjField filterField, List<string> values, bool showSummaries)
        {
            // Clearing the filter and showing every row first means the autofilter is applied to
            // the whole outline.
            prjApp.FilterClear();
            prjApp.SummaryTasksShow(true);
            prjApp.OutlineShowAllTasks();
            // A unique ID of 0 is dropped from the task filter list, and the caller's list is
            // changed as well.
            if (filterField == PjField.pjTaskUniqueID && values.Contains(0.ToString())) values.Remove(0.ToString());
            // Create an autofilter to show only the specified values.
            string FilterField = prjApp.FieldConstantToFieldName(filterField);

            // Values will contain both parent unique ids, and unique ids list, as well as the given task.
            // which may or may not have parents, but we're enumerating all possibilities.
            // This is to make sure that missing parents don't make out network seem disconnected.
            // Let's remove any duplicates then join it all into a tab delimited single string as
            // MSP wants it.

            values = values.Distinct().ToList();
            // The values are joined with a tab character, e.g. ["5","9"] becomes "5\t9".
            string valuesString = string.Join(string.Format("{0}", (char)9), values.ToArray());

            prjApp.SetAutoFilter(FilterField, PjAutoFilterType.pjAutoFilterIn, Type.Missing, valuesString);
            prjApp.SummaryTasksShow(showSummaries);
        }

        /// <summary>
        /// This method will find the Normal Task View with the given task Field Equals a value.
        /// The view will select that task at the end.
        /// </summary>
        /// <param name="prj">The MSPProject Project to find the Task in.</param>
        /// <param name="taskFieldToLookIn">The Task field to look in, ONLY Use taskField.GUID or TaskField.UniqueID</param>
        /// <param name="value">The value to find where the task field equals it.</param>
        /// <returns>True if found, False if not found.</returns>
        public static bool FindValueInTaskView(Project prj, PjField taskFieldToLookIn, string value)
        {
            if (prj == null || string.IsNullOrWhiteSpace(value)) return false;
            Application prjApp = prj.GetApplication();
            try
            {
                string findTaskField = prjApp.FieldConstantToFieldName(taskFieldToLookIn);
                if(!prjApp.FindEx(findTaskField, "equals", value, Type.Missing, Type.Missing, taskFieldToLookIn, PjComparison.pjCompareEquals))
                {
                    // When the first search fails, it shows all rows and clears groups, then
                    // searches once more.
                    MSPProjectExtensions.ShowAll(prj, true);
                    return prjApp.FindEx(findTaskField, "equals", value, Type.Missing, Type.Missing, taskFieldToLookIn, PjComparison.pjCompareEquals);
                }else
                if(taskFieldToLookIn == PjField.pjTaskUniqueID)
                {
                    // A find that succeeds but leaves no task selected is run again, which makes
                    // sure the task ends up selected.
                    if(prjApp.FirstSelectedTask() == null)
                    {
                        if(!prjApp.FindEx(findTaskField, "Equals", value, Type.Missing, Type.Missing, taskFieldToLookIn, PjComparison.pjCompareEquals))
                        {
                            MSPProjectExtensions.ShowAll(prj, true);
                            return prjApp.FindEx(findTaskField, "Equals", value, Type.Missing, Type.Missing, taskFieldToLookIn, PjComparison.pjCompareEquals);
                        }
                        return true;
                    }
                    return true;
                }
                return true;
            }
            catch (Exception)
            {
                // Any COM failure while searching is reported as not found.
                return false;
            }
        }
    }
}
