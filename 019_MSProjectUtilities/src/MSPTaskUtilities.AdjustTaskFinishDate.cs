/*
 * Moves a Microsoft Project task's finish date by changing its duration instead of setting the
 * finish directly. It rejects null tasks, summary tasks and finish dates before the start, and
 * reports failure in the returned result. Otherwise it measures the gap between the current and
 * new finish, then shrinks or grows the duration by that amount. Afterwards it restores the task's
 * saved type and constraint, and any exception becomes a failed result.
 */
using System;

using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;

using MSProjectUtilities.Tasks;

namespace MSProjectUtilities
{
    public static partial class MSPTaskUtilities
    {
        public static AdjustTaskEndDateResult AdjustTaskFinishDate(Task t, DateTime newFinish)
        {
            if (t == null)
                return new AdjustTaskEndDateResult { Success = false, Message = "Finish date cannot be adjusted on a blank task." };

            if (t.Summary == true)
                return new AdjustTaskEndDateResult { Success = false, Message = "Finish dates cannot be adjusted on summary tasks." };

            if (newFinish < t.Start)
                return new AdjustTaskEndDateResult { Success = false, Message = "The finish date provided is earlier than the current start date of the task. Finish date cannot be adjusted." };

            try
            {
                var app = t.GetApplication();
                // Snapshot of the type and constraint taken before anything changes, so both can
                // be put back after the duration edit.
                var state = ResetableMSPTask.FromTask(t);

                var currentFinish = (DateTime)t.Finish;

                // Only tasks with assignments are switched to fixed work for the edit; the saved
                // type is restored further down.
                if (t.Type != PjTaskFixedType.pjFixedWork && t.Assignments.Count > 0)
                    t.Type = PjTaskFixedType.pjFixedWork;

                var adjust = 0d;

                // Non-elapsed tasks measure the gap in working time on the task calendar; elapsed
                // tasks count every clock minute. For example, moving a finish from Friday 17:00
                // to Monday 17:00 adds 4320 elapsed minutes.
                if (!t.IsDurationElapsed())
                {
                    var cal = t.GetTaskCalendar();

                    // Move finish forward
                    if (currentFinish > newFinish)
                    {
                        // Manual tasks take the gap from StartDriver for the two dates rather than
                        // from DateDifference.
                        if (t.Manual)
                            adjust = t.StartDriver[newFinish, currentFinish];
                        else
                            adjust = app.DateDifference(newFinish, currentFinish, cal);

                        t.Duration -= adjust;
                    }
                    // Move finish backward
                    else
                    {
                        if (t.Manual)
                            adjust = t.StartDriver[currentFinish, newFinish];
                        else
                            adjust = app.DateDifference(currentFinish, newFinish, cal);

                        t.Duration += adjust;
                    }
                }
                // Elapsed duration task
                else
                {
                    // Move forward
                    if (currentFinish > newFinish)
                    {
                        adjust = (currentFinish - newFinish).TotalMinutes;

                        t.Duration -= adjust;
                    }
                    // Move backward
                    else
                    {
                        adjust = (newFinish - currentFinish).TotalMinutes;

                        t.Duration += adjust;
                    }
                }

                if (t.Type != state.SavedType)
                    t.Type = state.SavedType;


                // The saved constraint type is reapplied only when the duration change altered the
                // constraint date.
                if(t.ConstraintDate as DateTime? != state.SavedConstraintDate)
                    t.ConstraintType = state.SavedConstraintType;

                // With no saved constraint date, the date is cleared to "NA" so the edit leaves no
                // new constraint behind.
                if (state.SavedConstraintDate != null)
                    t.ConstraintDate = state.SavedConstraintDate;
                else if(t.ConstraintDate.ToString() != "NA")
                    t.ConstraintDate = "NA";

                return new AdjustTaskEndDateResult { Success = true };
            }
            catch (Exception)
            {
                return new AdjustTaskEndDateResult { Success = false, Message = "An unexpected error occured, finish date could not be adjusted." };
            }
        }
    }
}
