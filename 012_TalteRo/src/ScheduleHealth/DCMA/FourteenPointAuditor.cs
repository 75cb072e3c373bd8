/*
 * Runs schedule-health checks against Microsoft Project tasks and task dependencies, one check per
 * public method. Each per-item audit starts from a passing AuditedItemResult. When a rule is
 * broken, the audit sets Passed to false and attaches a FailedItemModel built from the task
 * involved, using the shared multi-project helper. Null inputs pass, and most task checks skip
 * tasks that are 100 percent complete. The critical path test instead changes the live project:
 * inside an undo transaction it delays the earliest unfinished task on a TracePath, recalculates,
 * measures how far the focus task's finish moves, and then undoes the change.
 */
using emi = Microsoft.Office.Interop.MSProject;
using Microsoft.Win32;
using MSPTask = Microsoft.Office.Interop.MSProject.Task;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.Tasks;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using TalteRo.DependencyAnalysis;
using CyraVik.Common.Logging;

namespace TalteRo.ScheduleHealth.DCMA
{
    public partial class FourteenPointAuditor : IFourteenPointAuditor
    {
        #region Constructor
        readonly ISSILogger logger;
        /// <summary>
        /// Stores the logger and the multi-project helper; the helper is passed into every
        /// FailedItemModel the audits create.
        /// </summary>
        public FourteenPointAuditor(ISSILogger logger,
            IMSPIntegratedProjectHelper multiProjectHelper)
        {
            this.logger = logger;
            this.multiProjectHelper = multiProjectHelper;
        }
        #endregion Constructor
        #region Interface Methods
        /// <summary>
        /// Fails an unfinished task whose Predecessors or Successors text is blank. The three
        /// checks are independent and each overwrites FailedItem, so when both lists are blank the
        /// message left on the result is "Missing Successors".
        /// </summary>
        public AuditedItemResult AuditForMissingLinks(MSPTask t)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (t != null)
            {
                // Completed tasks are never flagged, whatever their links.
                if (t.PercentComplete < 100)
                {
                    if (string.IsNullOrWhiteSpace(t.Predecessors) && string.IsNullOrWhiteSpace(t.Successors))
                    {
                        returnValue.Passed = false;
                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Missing Predecessors and Successors", multiProjectHelper);
                    }

                    if (string.IsNullOrWhiteSpace(t.Predecessors))
                    {
                        returnValue.Passed = false;
                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Missing Predecessors", multiProjectHelper);
                    }

                    if (string.IsNullOrWhiteSpace(t.Successors))
                    {
                        returnValue.Passed = false;
                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Missing Successors", multiProjectHelper);
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Lag is held in minutes, so only a strictly negative value fails; zero lag passes both
        /// this check and the positive-lag check.
        /// </summary>
        public AuditedItemResult AuditForDependencyWithNegativeLag(emi.TaskDependency tDep)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (tDep != null)
            {
                if (tDep.Lag < 0)
                {
                    returnValue.Passed = false;

                    // The lag is formatted using the successor (To) task's project and the
                    // dependency's LagType, so the message shows the unit the link was entered in.
                    var theProject = tDep.To.ProjectObject();
                    string lagValue = MSPDurationUtilities.ConvertDurationMinutesToDurationString(tDep.Lag, tDep.LagType, theProject);

                    // The failure is reported on the successor task and names the predecessor by
                    // its ID.
                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predessor {tDep.From.ID} has {lagValue} of lag", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Mirror of the negative-lag audit: any lag above zero minutes fails, reported on the
        /// successor task.
        /// </summary>
        public AuditedItemResult AuditForDependencyWithPositiveLag(emi.TaskDependency tDep)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (tDep != null)
            {
                if (tDep.Lag > 0)
                {
                    returnValue.Passed = false;

                    var theProject = tDep.To.ProjectObject();
                    string lagValue = MSPDurationUtilities.ConvertDurationMinutesToDurationString(tDep.Lag, tDep.LagType, theProject);

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predessor {tDep.From.ID} has {lagValue} of lag", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Only a Start-to-Finish link fails; all other link types pass.
        /// </summary>
        public AuditedItemResult AuditForSFDependencyType(emi.TaskDependency tDep)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (tDep != null)
            {
                if (tDep.Type == emi.PjTaskLinkType.pjStartToFinish)
                {
                    returnValue.Passed = false;

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predecessor {tDep.From.ID} has a Start-to-Finish dependency type", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Fails Start-to-Start and Finish-to-Finish links. A link has a single type, so at most
        /// one of the two branches runs.
        /// </summary>
        public AuditedItemResult AuditForSSorFFDependencyType(emi.TaskDependency tDep)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (tDep != null)
            {
                if (tDep.Type == emi.PjTaskLinkType.pjStartToStart)
                {
                    returnValue.Passed = false;

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predessor {tDep.From.ID} has a Start-to-Start dependency type", multiProjectHelper);
                }

                if (tDep.Type == emi.PjTaskLinkType.pjFinishToFinish)
                {
                    returnValue.Passed = false;

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predessor {tDep.From.ID} has a Finish-to-Finish dependency type", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Broader than the two checks above: any link that is not Finish-to-Start fails, including
        /// SS, FF and SF.
        /// </summary>
        public AuditedItemResult AuditForNonFSDependencyType(emi.TaskDependency tDep)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (tDep != null)
            {
                if (tDep.Type != emi.PjTaskLinkType.pjFinishToStart)
                {
                    returnValue.Passed = false;

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(tDep.To, $"Predessor {tDep.From.ID} has does not have a Finish-to-Start dependency type", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Flags unfinished tasks with one of four hard constraints: Must-Start-On, Must-Finish-On,
        /// Start-No-Later-Than or Finish-No-Later-Than. Every other constraint type passes.
        /// </summary>
        public AuditedItemResult AuditForHardConstraints(MSPTask t)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (t != null)
            {
                if (t.PercentComplete < 100)
                {
                    // ConstraintType comes back untyped from interop and is cast to the enum
                    // before comparison.
                    var constraintType = (emi.PjConstraint)t.ConstraintType;

                    if (constraintType == emi.PjConstraint.pjMSO)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Must-Start-On constraint", multiProjectHelper);
                    }

                    if (constraintType == emi.PjConstraint.pjMFO)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Must-Finish-On constraint", multiProjectHelper);
                    }

                    if (constraintType == emi.PjConstraint.pjSNLT)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Start-No-Later-Than constraint", multiProjectHelper);
                    }

                    if (constraintType == emi.PjConstraint.pjFNLT)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Finish-No-Later-Than constraint", multiProjectHelper);
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// highDurationDefinition is in minutes and is compared strictly with TotalSlack through
        /// HasHighDuration. With a threshold of 2400, a slack of 2400 passes and 2401 fails.
        /// </summary>
        public AuditedItemResult AuditForHighTotalSlack(MSPTask t, int highDurationDefinition)
        {
            var returnValue = new AuditedItemResult() { Passed = true };


            if (t != null)
            {
                if (HasHighDuration(t, t.TotalSlack, highDurationDefinition))
                {
                    returnValue.Passed = false;

                    var theProject = t.ProjectObject();
                    // The unit is derived from the task's displayed total-slack field text, so the
                    // message reuses the unit the user sees for that field.
                    var constantDurationType = MSPDurationUtilities.GetDurationUnitType(t.GetField(emi.PjField.pjTaskTotalSlack));

                    var durationValue = string.Empty;

                    // Without a project object the slack cannot be formatted. The message then
                    // carries an empty duration string, and a log entry records the task's
                    // UniqueID.
                    if (theProject != null)
                    {
                        durationValue = MSPDurationUtilities.ConvertDurationMinutesToDurationString(t.TotalSlack,
                                                                 constantDurationType,
                                                                 theProject);
                    }
                    else
                    {
                        logger.Log($"Project object could not be set.\nTask UID = {t.UniqueID}");
                    }


                    returnValue.FailedItem = FailedItemModel.FromMSPTask(t, $"Task has {durationValue} of total float", multiProjectHelper);
                }
            }


            return returnValue;
        }

        /// <summary>
        /// Fails only unfinished tasks with total slack strictly below zero; zero slack passes.
        /// </summary>
        public AuditedItemResult AuditForNegativeTotalSlack(MSPTask t)
        {
            var returnValue = new AuditedItemResult() { Passed = true };


            if (t != null)
            {
                if (t.PercentComplete < 100 && t.TotalSlack < 0)
                {
                    returnValue.Passed = false;

                    returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has negative float", multiProjectHelper);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Takes a baseline selector and casts it to the interop PjBaselines value. A null task, or
        /// a task without that baseline, returns the passing result early.
        /// </summary>
        public AuditedItemResult AuditForHighBaselineDuration(MSPTask t, int highDurationDefinition, MSPBaseline chosenBaseline)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (t == null)
            {
                return returnValue;
            }

            var bl = (emi.PjBaselines)chosenBaseline;

            if (!t.HasBaseline(bl))
            {
                return returnValue;
            }

            // A missing baseline duration is treated as 0. That value exceeds the threshold only
            // if highDurationDefinition is negative.
            var thisDuration = t.GetBaselineDuration(bl) ?? 0;

            if (HasHighDuration(t, thisDuration, highDurationDefinition))
            {
                returnValue.Passed = false;

                // Looks up the field constant for the chosen baseline's Duration field so its
                // displayed text can supply the duration unit for the message.
                var f = MSPFieldHelper.GetBaselineFieldConstant(bl, BaselineDataPoint.Duration, emi.PjFieldType.pjTask);
                var theProject = t.ProjectObject();

                var constantDurationType = MSPDurationUtilities.GetDurationUnitType(t.GetField(f));

                string actualDuration = MSPDurationUtilities.ConvertDurationMinutesToDurationString(thisDuration,
                                                                              constantDurationType,
                                                                              theProject);

                returnValue.FailedItem = FailedItemModel.FromMSPTask(t, $"Task has {actualDuration} of {chosenBaseline} duration", multiProjectHelper);
            }

            return returnValue;
        }

        /// <summary>
        /// Compares task dates with the project status date. The six checks are independent, and
        /// each one that matches overwrites FailedItem, so the last matching message is reported.
        /// </summary>
        public AuditedItemResult AuditForInvalidDates(MSPTask t)
        {
            var returnValue = new AuditedItemResult() { Passed = true };
            DateTime dtStatusDate;

            if (t != null)
            {
                // StatusDate is round-tripped through its string form. If that text does not parse
                // as a date, no check runs and the task passes.
                if (DateTime.TryParse(t.ProjectObject().StatusDate.ToString(), out dtStatusDate))
                {
                    // A task spanning the status date with no actual start has a forecast start
                    // that should already have happened. The fifth check covers the case where its
                    // finish is also on or before the status date, so the two never match
                    // together.
                    if (t.Start <= dtStatusDate && t.Finish > dtStatusDate && !MSPTaskExtensions.HasActualStart(t))
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Forecast Start Date prior to status date", multiProjectHelper);
                    }

                    // Started but unfinished work whose finish is on or before the status date.
                    if (t.Finish <= dtStatusDate && t.PercentComplete < 100 && MSPTaskExtensions.HasActualStart(t))
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Forecast Finish Date prior to status date", multiProjectHelper);
                    }

                    // A task with an actual start whose Start lies after the status date.
                    if (t.Start > dtStatusDate && MSPTaskExtensions.HasActualStart(t) && t.PercentComplete < 100)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Actual Start Date after the status date", multiProjectHelper);
                    }

                    // A complete task that spans the status date, i.e., its Finish is later than
                    // the status date. Example: Start the day before, Finish the day after, 100
                    // percent complete.
                    if (t.Finish > dtStatusDate && t.Start <= dtStatusDate && t.PercentComplete == 100)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Actual Finish Date after the status date", multiProjectHelper);
                    }

                    if (t.Start <= dtStatusDate && t.Finish <= dtStatusDate && !MSPTaskExtensions.HasActualStart(t))
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Forecast Start and Finish Dates prior to status date", multiProjectHelper);
                    }

                    if (t.Start > dtStatusDate && t.Finish > dtStatusDate && t.PercentComplete == 100)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task has Actual Start and Finish Dates after the status date", multiProjectHelper);
                    }
                }
            }


            return returnValue;
        }

        /// <summary>
        /// Applies only to unfinished tasks with a positive duration, so zero-duration milestones
        /// always pass. For non-negative work and cost, at most one of the two checks can match.
        /// </summary>
        public AuditedItemResult AuditForNoWorkAndCost(MSPTask t)
        {
            var returnValue = new AuditedItemResult() { Passed = true };

            if (t != null)
            {
                if (t.PercentComplete < 100 && t.Duration > 0)
                {
                    if (t.Work == 0 && t.Cost == 0)
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task Work and Cost is 0", multiProjectHelper);
                    }

                    // A task carrying work or cost must have at least one resource listed in
                    // ResourceNames.
                    if ((t.Work > 0 || t.Cost > 0) && string.IsNullOrWhiteSpace(t.ResourceNames))
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task Work or Cost value is greater than 0 but has no resource assignments.", multiProjectHelper);
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Fails when the baseline finish is on or before the status date and the current Finish is
        /// later than it. A baseline finish after the status date passes whatever the current
        /// finish is.
        /// </summary>
        public AuditedItemResult AuditForMissingBaselineFinish(MSPTask t, MSPBaseline bl)
        {
            var returnValue = new AuditedItemResult() { Passed = true };


            if (t != null && t.HasBaseline((emi.PjBaselines)bl))
            {
                DateTime dtStatusDate;
                if (DateTime.TryParse(t.ProjectObject().StatusDate.ToString(), out dtStatusDate))
                {
                    // The baseline finish is read only after HasBaseline succeeded for the same
                    // baseline.
                    var chReportDate = t.GetBaselineFinish((emi.PjBaselines)bl).Value;
                    if ((chReportDate <= dtStatusDate && t.Finish > chReportDate))
                    {
                        returnValue.Passed = false;

                        returnValue.FailedItem = FailedItemModel.FromMSPTask(t, "Task Missed Baseline Finish Date", multiProjectHelper);

                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// A TracePath with no traced tasks is analysed first, so the test works on a populated
        /// path. A null path returns a new, default CriticalPathTestResult.
        /// </summary>
        public CriticalPathTestResult RunCriticalPathTest(TracePath tempTp)
        {
            var returnValue = new CriticalPathTestResult();
            if (tempTp != null)
            {
                if (!tempTp.TracePathTasks.Any())
                {
                    tempTp.RunPathAnalysis();
                }


                returnValue = RunDCMACriticalPathTestMethod(tempTp);
            }

            return returnValue;
        }

        /// <summary>
        /// Delays the earliest unfinished path task by 600 working days of its own calendar, then
        /// checks whether the focus task's finish moves by about the same amount. If it does, the
        /// path is driving the focus task.
        /// </summary>
        private CriticalPathTestResult RunDCMACriticalPathTestMethod(TracePath tempTp)
        {
            logger.Log("Attempting to run the DCMA critical path test");

            var returnValue = new CriticalPathTestResult();
            // A path with no unfinished tasks returns the default result without touching the
            // project.
            if (!tempTp.TracePathTasks.Any(tpt => (tpt.Task.PercentComplete < 100)))
            {
                return returnValue;
            }

            var theApp = tempTp.PathFocusTask.GetApplication();
            // Recalculates before reading dates so the captured finishes reflect the current
            // schedule.
            theApp.CalculateProject();

            // FirstOrDefault is non-null here because the guard above guarantees at least one
            // unfinished task.
            MSPTask earliestTask = tempTp.TracePathTasks.Where(tpt => (tpt.Task.PercentComplete < 100))
                                        .OrderBy(tpt => tpt.Task.Start)
                                        .FirstOrDefault().Task;

            MSPTask latestTask = tempTp.PathFocusTask;

            returnValue.EarliestTaskInfo = MSPSimpleTask.FromTask(earliestTask);
            returnValue.LatestTaskInfo = MSPSimpleTask.FromTask(latestTask);


            // The original finishes and remaining duration are captured before any change; they
            // are both the baseline for measurement and the values restored afterwards.
            var earliestTaskFinish = (DateTime)earliestTask.Finish;
            var latestTaskFinish = (DateTime)latestTask.Finish;
            var earliestTaskRemainingDuration = (int)earliestTask.RemainingDuration;

            returnValue.CriticalPathStartDate = (DateTime)earliestTask.Start;
            returnValue.CriticalPathOriginalEndDate = latestTaskFinish;

            // When the earliest unfinished task is the focus task itself, nothing is delayed and
            // only the start and original end dates are filled in.
            if (earliestTask != latestTask)
            {
                var earliestTaskCalendar = earliestTask.TaskCalendar();
                var calendarMinutesPerDay = earliestTaskCalendar.MinutesPerDay(earliestTask);
                // Example: a calendar with 480 minutes per day gives 288,000 working minutes to
                // add.
                var elapsedMinutes = calendarMinutesPerDay * 600;
                // The finish change and the recalculation are grouped in one undo transaction, so
                // the single Undo below reverses both.
                theApp.OpenUndoTransaction("Adjusted Duration for Critical Path test");

                earliestTask.AdjustFinishDate((DateTime)theApp.DateAdd(earliestTaskFinish, elapsedMinutes, earliestTaskCalendar));

                theApp.CalculateProject();
                theApp.CloseUndoTransaction();

                // The shifted finishes must be read after the recalculation and before Undo, which
                // restores the schedule.
                var earliestTask2Finish = (DateTime)earliestTask.Finish;
                var latestTask2Finish = (DateTime)latestTask.Finish;

                theApp.Undo();

                returnValue.CriticalPathOffsetEndDate = latestTask2Finish;

                double addedMinutes;

                // Auto-scheduled tasks measure the shift in working minutes on their calendar;
                // manual tasks read it through StartDriver indexed by the two finish dates.
                if (earliestTask.Manual == false)
                {
                    addedMinutes = theApp.DateDifference(earliestTaskFinish, earliestTask2Finish, earliestTaskCalendar);
                }
                else
                {
                    addedMinutes = earliestTask.StartDriver[earliestTaskFinish, earliestTask2Finish];
                }

                double offsetMinutes;

                if (latestTask.Manual == false)
                {
                    offsetMinutes = theApp.DateDifference(latestTaskFinish, latestTask2Finish, latestTask.TaskCalendar());
                }
                else
                {
                    offsetMinutes = latestTask.StartDriver[latestTaskFinish, latestTask2Finish];
                }

                returnValue.AddedMinutes = addedMinutes;
                returnValue.OffsetMinutes = offsetMinutes;

                // Passes when the focus task's shift is within one working day of the added delay.
                // Example: with 480 minutes per day, adding 288,000 and seeing 287,700 passes
                // (difference 300), while a shift of 0 fails.
                if (Math.Abs(returnValue.OffsetMinutes - returnValue.AddedMinutes) < latestTask.TaskCalendar().MinutesPerDay())
                {
                    returnValue.Passed = true;
                }
                else
                {
                    returnValue.Passed = false;
                }

                // If Undo did not restore the earliest task's finish, the finish is set back
                // directly and the project recalculated.
                if (earliestTask.Finish != earliestTaskFinish)
                {
                    earliestTask.AdjustFinishDate(earliestTaskFinish);
                    theApp.CalculateProject();

                    // As a last step the task is temporarily switched to fixed work so that
                    // setting its remaining duration back does not alter its work. The original
                    // task type is then restored.
                    if (earliestTask.Finish != earliestTaskFinish)
                    {
                        var earliestTaskType = earliestTask.Type;
                        earliestTask.Type = emi.PjTaskFixedType.pjFixedWork;
                        earliestTask.RemainingDuration = earliestTaskRemainingDuration;

                        theApp.CalculateProject();
                        earliestTask.Type = earliestTaskType;
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Ratio of path length plus the focus task's total slack to the path length. Example:
        /// slack 0 gives 1; slack equal to the path length gives 2.
        /// </summary>
        public double GetCriticalPathLengthIndex(TracePath tempTp)
        {
            return (tempTp.EndToEndDuration + tempTp.PathFocusTask.TotalSlack) / tempTp.EndToEndDuration;
        }
        #endregion Interface Methods
        #region Helper Methods
        /// <summary>
        /// Always false for completed tasks. Otherwise true only when durationMinutes is strictly
        /// greater than the threshold, both in minutes.
        /// </summary>
        private bool HasHighDuration(MSPTask t, double durationMinutes, int highDurationDefinition)
        {
            var returnValue = false;

            if (t.PercentComplete < 100)
            {
                if (durationMinutes > highDurationDefinition)
                {
                    returnValue = true;
                }
                else
                {
                    returnValue = false;
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Yields each calendar date from the date of from through the date of thru inclusive, with
        /// times of day dropped. When thru falls on an earlier date than from, nothing is yielded.
        /// </summary>
        private IEnumerable<DateTime> EachDay(DateTime from, DateTime thru)
        {
            for (var day = from.Date; day.Date <= thru.Date; day = day.AddDays(1)) yield return day;
        }
        #endregion Helper Methods
    }
}
