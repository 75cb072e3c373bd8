using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MSProjectUtilities
{
    /// <summary>
    /// Class sepecifcally for miscellaneous task methods.
    /// </summary>
    public static partial class MSPTaskUtilities
    {
        /// <summary>
        /// Calculates the Task Duration from a provided target completion date
        /// </summary>
        /// <param name="t"></param>
        public static void AdjustTaskFinishDate2(Task t, DateTime pickDate)
        {
            Calendar projCal = t.TaskCalendar();
            Application app = t.GetApplication();

            try
            {
                int originalConstraintType = (int)t.ConstraintType;
                double delta;
                var pickedDate = pickDate;

                if (pickedDate < t.Start)
                {
                    return;
                }
                else if (t.Finish > pickedDate)
                {
                    delta = app.DateDifference(pickedDate, (DateTime)t.Finish, projCal);
                    t.Duration -= delta;

                }

                if (t.Finish < pickedDate)
                {
                    delta = app.DateDifference((DateTime)t.Finish, pickedDate, projCal);
                    t.Duration += delta;

                }

                t.ConstraintType = originalConstraintType;
            }
            catch (Exception exc)
            {
#if DEBUG
                System.Diagnostics.Debugger.Break();
                System.Diagnostics.Debug.WriteLine("Error changing adjusting finish date for alerting: " + exc.ToString() + " ... : " + exc.Message);
#endif
            }
        }

        /// <summary>
        /// Returns the earliest resume date of the non-complete assignments on the task
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        public static DateTime? GetTaskResumeDateFromAssignments(Task t)
        {
            DateTime? resume = null;
            if (t == null || !t.IsInProgress())
            {
                return resume;
            }

            if (t.Assignments.Count > 0)
            {
                // Find all resume dates for each non-complete assignment. Pick the earliest resume date.

                var resumeList = new List<DateTime>();

                foreach (Assignment a in t.Assignments)
                {
                    if (a.RemainingValue() <= 0)
                    {
                        continue;
                    }

                    var r = a.Resume();
                    if (r.HasValue)
                        resumeList.Add(r.Value);
                }

                resume = resumeList.Count > 0 ? resumeList.Min() : t.Resume;
            }
            else
            {
                resume = t.Resume;
            }

            return resume;
        }

        /// <summary>
        /// Returns True if the provided UniqueID exists, even as part of a subproject, False otherwise
        /// </summary>
        /// <returns></returns>
        public static bool UniqueIDExists(Project prj, int uid)
        {
            if (prj != null)
                try
                {
                    Task t = prj.Tasks.UniqueID[uid];

                    return true;
                }
                catch (Exception)
                {
                    return false;
                }
            else
                return false;
        }

        /// <summary>
        /// Returns an array of tasks from project task collection for easier processing
        /// </summary>
        /// <param name="oppOption"></param>
        /// <returns></returns>
        public static Task[] GetTaskArray(this Project prj, OperationOption oppOption)
        {
            if (prj == null)
                return new Task[0];

            List<Task> tList = new List<Task>();

            switch (oppOption)
            {
                case OperationOption.AllTasks:
                    if (prj.Subprojects.Count > 0)
                        foreach (Subproject sp in prj.Subprojects)
                            tList.AddRange(sp.SourceProject.Tasks.ToArray());
                    tList.AddRange(prj.Tasks.ToArray());
                    break;

                case OperationOption.SelectedTasks:
                    if (prj.GetApplication().ActiveSelectionHasTasks())
                        tList.AddRange(prj.GetApplication().ActiveSelection.Tasks.ToArray());
                    break;

                case OperationOption.AllTasksInCurrentFilter:
                    Microsoft.Office.Interop.MSProject.Tasks tasks = prj.TasksInCurrentFilter();

                    if (tasks != null)

                        tList.AddRange(tasks.ToArray());
                    break;
            }

            tList = tList.Where((t) => t.ExternalTask == false).ToList();

            return tList.ToArray();
        }
        /// <summary>
        /// Returns  true if the two tasks have identical Field values,  false otherwise.
        /// </summary>
        /// <param name="t1"></param>
        /// <param name="t2"></param>
        /// <returns></returns>
        public static bool AreTasksEqual(Task t1, Task t2)
        {
            if (t1 == null || t2 == null)
            {
                if(t1 == null && t2 == null)
                {
                    return true;
                }
                else
                {
                    return false;
                }               
            }

            try
            {

                bool retVal = true;

                if (t1.ID != t2.ID)
                    retVal = false;

                if (t1.UniqueID != t2.UniqueID)
                    retVal = false;

                if (t1.Name != t2.Name)
                    retVal = false;

                if (t1.Duration != t2.Duration)
                    retVal = false;

                if (t1.Start != t2.Start)
                    retVal = false;

                if (t1.Finish != t2.Finish)
                    retVal = false;

                if (t1.Project != t2.Project)
                    retVal = false;

                return retVal;
            }
            catch (Exception)
            {
                return false;
            }
        }


    }



}
