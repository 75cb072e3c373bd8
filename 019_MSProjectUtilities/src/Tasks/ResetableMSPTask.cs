/*
 * Captures a snapshot of one Microsoft Project task's schedule fields and later writes them back
 * to the same live task. FromTask copies the task's values into read-only properties and keeps a
 * reference to the task. ResetActualAndForecastDates, ResetBaselineDatesAndDuration and ResetWork
 * push those saved values back onto it. ResetActualAndForecastDates clears the task's links and
 * fixes its type while start, duration, splits, progress and constraint are restored, then puts
 * the links and type back. The IsTaskTheSame methods compare the live task against the snapshot,
 * and Dispose drops the task reference, after which the null-checking methods skip their work or
 * return false.
 */
using System;
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities.MultiProject;

namespace MSProjectUtilities.Tasks
{
    public class ResetableMSPTask : IResetableMSPTask, IDisposable
    {
        #region Private 
        /// <summary>
        /// Milestone flag read by FromTask and written back by ResetActualAndForecastDates right
        /// after ResetDuration has changed the task's duration.
        /// </summary>
        private bool markedAsMilestone;
        #endregion

        #region Public Properties
        public int UniqueID { get; private set; }
        public DateTime SavedForecastStart { get; private set; }
        public DateTime SavedForecastFinish { get; private set; }
        public DateTime? SavedActualStart { get; private set; }
        public DateTime? SavedActualFinish { get; private set; }
        /// <summary>
        /// Duration, percent complete, remaining work and baseline duration are held as the raw COM
        /// values, so they can be written back unchanged and compared with Equals.
        /// </summary>
        public object SavedDuration { get; private set; }
        public object SavedPctComplete { get; private set; }
        /// <summary>
        /// Resume date is kept as text and is only ever compared as text, in ResetPercentComplete
        /// and IsTaskTheSamePercentComplete.
        /// </summary>
        public string SavedResumeDate { get; private set; }
        public PjConstraint SavedConstraintType { get; private set; }
        public DateTime? SavedConstraintDate { get; private set; }
        public object SavedRemainingWorkMinutes { get; private set; }
        public PjTaskFixedType SavedType { get; private set; }
        public DateTime? SavedBaselineStart { get; private set; }
        public DateTime? SavedBaselineFinish { get; private set; }
        public object SavedBaselineDurationMinutes { get; private set; }
        /// <summary>
        /// Starts empty so FromTask can append one entry per split part in the task's order; the
        /// reset code treats more than one entry as a split task.
        /// </summary>
        public List<ResetableSplitPart> SavedSplitParts { get; private set; } = new List<ResetableSplitPart>();
        /// <summary>
        /// Live task that every reset writes to; it is null after Dispose.
        /// </summary>
        public Task MSPTask { get; private set; }
        public bool IsDurationElapsed { get; private set; }
        #endregion

        #region Static Methods
        /// <summary>
        /// Returns null for a null task. Start and Finish are copied directly, while the optional
        /// dates are read through their text form so that a value that does not parse as a date
        /// ends up as null.
        /// </summary>
        public static IResetableMSPTask FromTask(Task t)
        {
            ResetableMSPTask retVal;
            if (t != null)
            {
                retVal = new ResetableMSPTask
                {
                    UniqueID = t.UniqueID,
                    SavedForecastStart = t.Start,
                    SavedForecastFinish = t.Finish,
                    SavedDuration = t.Duration,
                    SavedPctComplete = t.PercentComplete,
                    SavedConstraintType = (PjConstraint)t.ConstraintType,
                    SavedType = t.Type,
                    SavedRemainingWorkMinutes = t.RemainingWork,
                    SavedResumeDate = t.Resume.ToString(),
                    SavedBaselineDurationMinutes = t.BaselineDuration,
                    IsDurationElapsed = t.IsDurationElapsed(),
                    MSPTask = t
                };

                retVal.markedAsMilestone = t.Milestone;

                // Same pattern for each optional date: if the text form parses, keep the date,
                // otherwise store null, which the reset methods later write back as "NA".
                if (DateTime.TryParse(t.ConstraintDate.ToString(), out DateTime res))
                {
                    retVal.SavedConstraintDate = res;
                }
                else
                {
                    retVal.SavedConstraintDate = null;
                }

                if (DateTime.TryParse(t.ActualStart.ToString(), out DateTime res1))
                {
                    retVal.SavedActualStart = res1;
                }
                else
                {
                    retVal.SavedActualStart = null;
                }

                if (DateTime.TryParse(t.ActualFinish.ToString(), out DateTime res2))
                {
                    retVal.SavedActualFinish = res2;
                }
                else
                {
                    retVal.SavedActualFinish = null;
                }

                if (DateTime.TryParse(t.BaselineStart.ToString(), out DateTime res3))
                {
                    retVal.SavedBaselineStart = res3;
                }
                else
                {
                    retVal.SavedBaselineStart = null;
                }

                if (DateTime.TryParse(t.BaselineFinish.ToString(), out DateTime res4))
                {
                    retVal.SavedBaselineFinish = res4;
                }
                else
                {
                    retVal.SavedBaselineFinish = null;
                }

                // Each split part is copied into its own ResetableSplitPart, so later changes to
                // the task's splits do not touch the snapshot.
                foreach (SplitPart sp in t.SplitParts)
                {
                    ResetableSplitPart rSP = ResetableSplitPart.FromSplitPart(sp);
                    retVal.SavedSplitParts.Add(rSP);
                }

                return retVal;
            }

            return null;
        }
        #endregion

        #region Reset Methods
        /// <summary>
        /// Does nothing for a missing or summary task. The order matters: links are cleared and the
        /// type fixed, the task is pinned to the saved start, then duration, milestone, progress,
        /// constraint, type and links are restored.
        /// </summary>
        public void ResetActualAndForecastDates(IMSPIntegratedProjectHelper integratedProjectHelper = null)
        {
            if (TaskCanBeReset())
            {
                // Links are kept as their text form so they can be written back unchanged at the
                // end of the reset.
                string originalPredecessors = this.MSPTask.Predecessors;
                string originalSuccessors = this.MSPTask.Successors;

                this.MSPTask.Predecessors = string.Empty;
                this.MSPTask.Successors = string.Empty;

                // Fixed-work type holds only during the reset; SavedType is written back further
                // down.
                this.MSPTask.Type = PjTaskFixedType.pjFixedWork;

                // Only active tasks have their progress zeroed before the start is moved;
                // ResetPercentComplete writes the saved value back afterwards.
                if (this.MSPTask.IsActive())
                {
                    this.MSPTask.PercentComplete = 0;
                }

                // A start-no-earlier-than constraint at the saved start holds the task there while
                // the duration is rebuilt; ResetConstraint replaces it with the saved constraint
                // later.
                this.MSPTask.ConstraintType = PjConstraint.pjSNET;
                this.MSPTask.ConstraintDate = this.SavedForecastStart;

                this.MSPTask.Start = this.SavedForecastStart;

                this.ResetDuration();

                this.MSPTask.Milestone = this.markedAsMilestone;

                this.ResetPercentComplete(integratedProjectHelper);

                this.ResetConstraint();

                this.MSPTask.Type = this.SavedType;

                this.MSPTask.Predecessors = originalPredecessors;
                this.MSPTask.Successors = originalSuccessors;
            }
        }

        /// <summary>
        /// Only acts when the task currently has more than one split part. It deletes each part and
        /// then sets Start back to the saved forecast start.
        /// </summary>
        private void DeleteCurrentSplits()
        {
            if (this.MSPTask.SplitParts.Count > 1)
            {
                foreach (SplitPart msp in this.MSPTask.SplitParts)
                {
                    msp.Delete();
                }

                this.MSPTask.Start = this.SavedForecastStart;
            }
        }

        /// <summary>
        /// Removes any current splits, restores the duration, and re-creates the saved splits only
        /// when the snapshot had more than one part. Any exception is swallowed, leaving the task
        /// with whatever duration and splits it has at that point.
        /// </summary>
        private void ResetDuration()
        {
            try
            {
                this.DeleteCurrentSplits();
                this.ResetTaskDuration();

                if (this.SavedSplitParts.Count > 1)
                {
                    this.ResetTaskSplits();

                    //double logic here due to MSP moving the initial start whenever a split has elapsed periods
                    this.ResetTaskDuration();
                }
            }
            catch (Exception)
            {
                //unable to reset split, leave the split
            }
        }

        /// <summary>
        /// Only touches active tasks. Each actual date is written from the snapshot, or as "NA"
        /// when none was captured.
        /// </summary>
        private void ResetActualDates()
        {
            if (this.MSPTask.IsActive())
            {
                if (this.SavedActualStart != null)
                {
                    this.MSPTask.ActualStart = this.SavedActualStart;
                }
                else
                {
                    this.MSPTask.ActualStart = "NA";
                }

                if (this.SavedActualFinish != null)
                {
                    this.MSPTask.ActualFinish = this.SavedActualFinish;
                }
                else
                {
                    this.MSPTask.ActualFinish = "NA";
                }
            }
        }

        /// <summary>
        /// Type is written before the date; a missing saved date is written as "NA".
        /// </summary>
        private void ResetConstraint()
        {
            this.MSPTask.ConstraintType = this.SavedConstraintType;

            if (this.SavedConstraintDate != null)
            {
                this.MSPTask.ConstraintDate = this.SavedConstraintDate;
            }
            else
            {
                this.MSPTask.ConstraintDate = "NA";
            }
        }

        /// <summary>
        /// Only for active tasks. After the saved percent is written, a resume date whose text
        /// differs from the snapshot triggers MarkOnTrack with the helper, which may be null
        /// because callers can omit it.
        /// </summary>
        private void ResetPercentComplete(IMSPIntegratedProjectHelper integratedProjectHelper)
        {
            if (this.MSPTask.IsActive())
            {
                this.MSPTask.PercentComplete = this.SavedPctComplete;

                if (this.MSPTask.Resume.ToString() != this.SavedResumeDate)
                {
                    this.MSPTask.MarkOnTrack(integratedProjectHelper);
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// True only when a task is held and it is not a summary task.
        /// </summary>
        private bool TaskCanBeReset()
        {
            bool retVal = false;

            if (this.MSPTask != null)
            {
                if (this.MSPTask.Summary == false)
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Expects MSPTask to be set. Missing baseline dates are written as "NA"; the baseline
        /// duration is copied back as captured.
        /// </summary>
        public void ResetBaselineDatesAndDuration()
        {
            if (this.SavedBaselineStart != null)
            {
                this.MSPTask.BaselineStart = this.SavedBaselineStart;
            }
            else
            {
                this.MSPTask.BaselineStart = "NA";
            }

            if (this.SavedBaselineFinish != null)
            {
                this.MSPTask.BaselineFinish = this.SavedBaselineFinish;
            }
            else
            {
                this.MSPTask.BaselineFinish = "NA";
            }

            this.MSPTask.BaselineDuration = this.SavedBaselineDurationMinutes;
        }

        /// <summary>
        /// Skips summary tasks and any task whose actual finish parses as a date. Otherwise it
        /// moves the current finish back to the saved finish by changing Duration by the gap
        /// between the two.
        /// </summary>
        public void ResetTaskDuration()
        {
            if (this.MSPTask.Summary == false && DateTime.TryParse(this.MSPTask.ActualFinish.ToString(), out DateTime actualFinish) == false)
            {
                DateTime savedFinish = this.SavedForecastFinish;

                // If the saved finish lies before the current start, the duration is left as it
                // is.
                if (savedFinish >= this.MSPTask.Start)
                {
                    double difference = 0d;
                    DateTime finish = this.MSPTask.Finish;

                    // Non-elapsed durations measure the gap in working time: through StartDriver
                    // for manual tasks, or through DateDifference with the task calendar. Elapsed
                    // durations fall through to wall-clock minutes below.
                    if (!this.IsDurationElapsed)
                    {
                        var calendar = this.MSPTask.GetTaskCalendar();

                        if (finish > savedFinish)
                        {
                            if (this.MSPTask.Manual)
                            {
                                difference = this.MSPTask.StartDriver[savedFinish, finish];
                            }
                            else
                            {
                                difference = this.MSPTask.GetApplication().DateDifference(savedFinish, finish, calendar);
                            }
                            this.MSPTask.Duration -= difference;
                        }
                        else
                        {
                            if (this.MSPTask.Manual)
                            {
                                difference = this.MSPTask.StartDriver[finish, savedFinish];
                            }
                            else
                            {
                                difference = this.MSPTask.GetApplication().DateDifference(finish, savedFinish, calendar);
                            }
                            this.MSPTask.Duration += difference;
                        }
                    }
                    else
                    {
                        if (finish > savedFinish)
                        {
                            // Example: finish Tue 10:00, saved finish Tue 08:00 gives 120 minutes,
                            // so Duration drops by 120.
                            difference = (finish - savedFinish).TotalMinutes;
                            this.MSPTask.Duration -= difference;
                        }
                        else
                        {
                            difference = (savedFinish - finish).TotalMinutes;
                            this.MSPTask.Duration += difference;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// For each adjacent pair of saved parts, it splits the task across the gap from one part's
        /// finish to the next part's start. Three saved parts give two splits.
        /// </summary>
        public void ResetTaskSplits()
        {
            for (int i = 0; i < this.SavedSplitParts.Count - 1; i++)
            {
                DateTime firstSplitFinish = this.SavedSplitParts[i].SavedFinish;
                DateTime secondSplitStart = this.SavedSplitParts[i + 1].SavedStart;

                this.MSPTask.Split(firstSplitFinish, secondSplitStart);

                double difference;

                if (this.MSPTask.Manual)
                {
                    difference = this.MSPTask.StartDriver[firstSplitFinish, secondSplitStart];
                }
                else
                {
                    difference = this.MSPTask.GetApplication().DateDifference(firstSplitFinish, secondSplitStart, this.MSPTask.GetTaskCalendar());
                }

                // The gap is measured the same way as in ResetTaskDuration and taken off Duration
                // after each split.
                this.MSPTask.Duration -= difference;
            }
        }

        /// <summary>
        /// Only for non-summary tasks below 100 percent. Remaining work is written while the type
        /// is fixed-duration, and then the saved type is restored.
        /// </summary>
        public void ResetWork()
        {
            if (this.MSPTask != null)
            {
                if (this.MSPTask.Summary == false && this.MSPTask.PercentComplete < 100)
                {
                    this.MSPTask.Type = PjTaskFixedType.pjFixedDuration;
                    this.MSPTask.RemainingWork = this.SavedRemainingWorkMinutes;
                    this.MSPTask.Type = this.SavedType;
                }
            }
        }

        /// <summary>
        /// Compares start and finish at minute precision: seconds and ticks are dropped and Kind is
        /// kept, so 09:00:30 and 09:00:00 count as equal. Returns false when no task is held.
        /// </summary>
        public bool IsTaskTheSameStartAndFinish()
        {
            if (this.MSPTask != null)
            {
                bool retVal = true;

                DateTime taskStart = Convert.ToDateTime(this.MSPTask.Start);
                taskStart = new DateTime(taskStart.Year, taskStart.Month, taskStart.Day, taskStart.Hour, taskStart.Minute, 0, taskStart.Kind);
                DateTime savedStart = new DateTime(this.SavedForecastStart.Year, this.SavedForecastStart.Month, this.SavedForecastStart.Day, this.SavedForecastStart.Hour, this.SavedForecastStart.Minute, 0, this.SavedForecastStart.Kind);

                if (taskStart != savedStart)
                {
                    retVal = false;
                }

                DateTime taskFinish = Convert.ToDateTime(this.MSPTask.Finish);
                taskFinish = new DateTime(taskFinish.Year, taskFinish.Month, taskFinish.Day, taskFinish.Hour, taskFinish.Minute, 0, taskFinish.Kind);
                DateTime savedFinish = new DateTime(this.SavedForecastFinish.Year, this.SavedForecastFinish.Month, this.SavedForecastFinish.Day, this.SavedForecastFinish.Hour, this.SavedForecastFinish.Minute, 0, this.SavedForecastFinish.Kind);

                if (taskFinish != savedFinish)
                {
                    retVal = false;
                }

                return retVal;
            }

            return false;
        }

        public bool IsTaskTheSameDuration()
        {
            if (this.MSPTask != null)
            {
                bool retVal = true;

                // Static Equals on boxed values needs the same type and value, so boxed 5 and 5.0
                // count as different.
                if (!Equals(this.MSPTask.Duration, this.SavedDuration))
                {
                    retVal = false;
                }

                return retVal;
            }
            return false;
        }

        /// <summary>
        /// Both the resume date text and percent complete must match the snapshot; returns false
        /// when no task is held.
        /// </summary>
        public bool IsTaskTheSamePercentComplete()
        {
            if (this.MSPTask != null)
            {
                bool retVal = true;
                string taskResumeDate = this.MSPTask.Resume.ToString();
                if (taskResumeDate != this.SavedResumeDate || !Equals(this.MSPTask.PercentComplete, this.SavedPctComplete))
                {
                    retVal = false;
                }

                return retVal;
            }
            return false;
        }

        /// <summary>
        /// Only clears the reference; the task itself is not otherwise changed.
        /// </summary>
        public void Dispose()
        {
            this.MSPTask = null;
        }
        #endregion
    }
}
