using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.ScheduleHealth.Integrity
{
    /// <summary>
    /// BRASATECBuiltInAuditor provides all of the builtin auditing calculations for
    /// schedule health.
    /// </summary>
    public partial class BRASATECBuiltInAuditor : ISSIBuiltInAuditor
    {
        public BRASATECBuiltInAuditor(IMSPIntegratedProjectHelper multiProjectHelper)
        {
            this.multiProjectHelper = multiProjectHelper;
        }

        #region Dangling start/finish methods

        /// <summary>
        /// Calculates whether or not the task has a dangling start.
        /// </summary>
        /// <param name="t">The task to test.</param>
        public AuditedItemResult AuditTaskForDanglingStart(Task t)
        {
            // A null task yields a null result rather than a failed one, so callers must tell "not
            // audited" apart from "passed".
            return t != null ? AuditForDanglers(t, true) : null;
        }

        /// <summary>
        /// Calculates whether or not the task has a dangling finish.
        /// </summary>
        /// <param name="t">The task to test.</param>
        public AuditedItemResult AuditTaskForDanglingFinish(Task t)
        {
            return t != null ? AuditForDanglers(t, false) : null;
        }

        private AuditedItemResult AuditForDanglers(Task t, bool start)
        {
            var result = new AuditedItemResult();

            //check that the task has an actual start (or finish)
            if ((start ? t.HasActualStart() : t.HasActualFinish()))
            {
                return new AuditedItemResult
                {
                    Passed = true
                };
            }

            //look for predecessor (or successor) links
            TaskDependency[] deps = start ? t.PredecessorDependencies(this.multiProjectHelper) : t.SuccessorDependencies(this.multiProjectHelper);
            string errorReason = start ? "Task has dangling start" : "Task has dangling finish";

            //determine if any of the dependency links drives the start (or finish)
            if (deps != null && deps.Any(d => start ? ((d.Type == PjTaskLinkType.pjStartToStart || d.Type == PjTaskLinkType.pjFinishToStart)) : (d.Type == PjTaskLinkType.pjFinishToStart || d.Type == PjTaskLinkType.pjFinishToFinish)))
            {
                return new AuditedItemResult { Passed = true };
            }

            return new AuditedItemResult
            {
                Passed = false,
                FailedItem = FailedItemModel.FromMSPTask(t, errorReason, multiProjectHelper)
            };
        }

        #endregion Dangling start/finish methods

        #region Invalid status methods

        /// <summary>
        /// Audits the task to determine whether or not it has any invalid statuses.
        /// </summary>
        /// <param name="t">The task to audit.</param>
        public AuditedItemResult AuditTaskForInvalidStatus(Task t)
        {
            if (t == null) { return null; }

            var result = new AuditedItemResult { Passed = true };

            //get the status date
            DateTime statusDate = t.ProjectObject().ProjectStatusDate();

            //look for unfinished work before the status date
            if ((!t.HasActualStart() && t.Start <= statusDate) || (!t.HasActualFinish() && t.Finish <= statusDate))
            {
                //this is an invalid status
                result.Passed = false;
                // When both date checks below fail, the second one's reason replaces this one, so
                // only "Actual work after the status date" is reported.
                result.FailedItem = FailedItemModel.FromMSPTask(t, "Unfinished work before the status date", multiProjectHelper);
            }

            //look for actual work after the status date
            if ((t.HasActualStart() && t.Start > statusDate) || (t.HasActualFinish() && t.Finish > statusDate))
            {
                //this is an invalid status
                result.Passed = false;
                result.FailedItem = FailedItemModel.FromMSPTask(t, "Actual work after the status date", multiProjectHelper);
            }

            //proceed with checking
            if (t.IsInProgress())
            {

                DateTime tCurrentResumeDate = t.Resume;
                DateTime tExpectedResumeDate = t.ExpectedResume(statusDate).Value;

                // A resume date earlier than the expected resume means remaining work sits before
                // the status date. With assignments, the verdict comes from the per-assignment
                // resume dates instead of the task's.
                if (tCurrentResumeDate < tExpectedResumeDate)
                {

                    if (t.Assignments.Count > 0)
                    {
                        result = result.Passed ? CheckAssignmentsForInvalidStatus(t, statusDate) : result;
                    }
                    else
                    {
                        //this is an invalid status
                        result.Passed = false;
                        result.FailedItem = FailedItemModel.FromMSPTask(t, "Unfinished work before the status date", multiProjectHelper);
                    }
                }

                // A resume date later than the expected resume is judged first by the timescaled
                // actuals, then by split parts, and only fails outright when the task has neither.
                if (tCurrentResumeDate > tExpectedResumeDate)
                {
                    if (true == (t.ActualWork > 0 || t.ActualCost > 0))
                    {
                        result = result.Passed ? CheckActualsForInvalidStatus(t, tExpectedResumeDate) : result;
                    }
                    else if (t.SplitParts.Count > 1)
                    {
                        result = result.Passed ? CheckSplitsForInvalidStatus(t, statusDate, tCurrentResumeDate) : result;
                    }
                    else
                    {

                        //this is an invalid status
                        result.Passed = false;
                        result.FailedItem = FailedItemModel.FromMSPTask(t, "Actual work after the status date", multiProjectHelper);
                    }
                }
            }

            return result;
        }

        private AuditedItemResult CheckSplitsForInvalidStatus(Task t, DateTime statusDate, DateTime tCurrentResumeDate)
        {
            var result = new AuditedItemResult { Passed = true };

            // Takes the earliest split part that starts after the status date. The task passes
            // when that part is the one it resumes on, or when no part starts after the status
            // date.
            SplitPart part = t.SplitParts.ToArray().OrderBy(s => s.Start).Where(s => s.Start > statusDate).FirstOrDefault<SplitPart>();
            if (part != null)
            {
                if (part.Start != tCurrentResumeDate)
                {
                    result.Passed = false;
                    result.FailedItem = FailedItemModel.FromMSPTask(t, "Actual work after the status date", multiProjectHelper);
                }
            }

            return result;
        }

        private AuditedItemResult CheckActualsForInvalidStatus(Task t, DateTime tExpectedResumeDate)
        {
            var result = new AuditedItemResult { Passed = true };

            //to do this, we need to check the timescaledata of the Work and the Cost
            TimeScaleValues timeScaleValues = null;

            // Work is preferred over cost, so a task with both is judged only on actual work. With
            // neither, no timescale data is read.
            if (t.Work > 0)
            {
                timeScaleValues = t.TimeScaleData(tExpectedResumeDate, t.Finish, PjTaskTimescaledData.pjTaskTimescaledActualWork, PjTimescaleUnit.pjTimescaleDays);
            }
            else if (t.Cost > 0)
            {
                timeScaleValues = t.TimeScaleData(tExpectedResumeDate, t.Finish, PjTaskTimescaledData.pjTaskTimescaledActualCost, PjTimescaleUnit.pjTimescaleDays);
            }


            // Any positive daily actual from the expected resume to the finish fails the task. The
            // loop stops at the first such day.
            foreach (var value in timeScaleValues)
            {
                if (value is TimeScaleValue tsv)
                {
                    string valueString = tsv.ValueString();
                    if (!string.IsNullOrWhiteSpace(valueString))
                    {
                        // The value string is parsed with the current culture, so it is read in
                        // the same format the application writes it.
                        if (double.Parse(valueString) > 0)
                        {
                            result.Passed = false;
                            result.FailedItem = FailedItemModel.FromMSPTask(t, "Actual work after the status date", multiProjectHelper);
                            break;
                        }
                    }
                }
            }

            return result;
        }

        private AuditedItemResult CheckAssignmentsForInvalidStatus(Task t, DateTime statusDate)
        {
            var result = new AuditedItemResult { Passed = true };

            //get a list of the assignments that are in progress along with the resume dates
            var tAssignmentItems = new List<Tuple<Assignment, DateTime>>();

            // Only in-progress assignments with a resume date take part. If none qualify, the task
            // passes.
            foreach (Assignment a in t.Assignments)
            {
                if (a.IsInProgress())
                {
                    DateTime? aResume = a.Resume();

                    if (aResume != null)
                    {
                        tAssignmentItems.Add(new Tuple<Assignment, DateTime>(a, aResume.Value));
                    }

                }
            }

            foreach (var tuple in tAssignmentItems)
            {
                Assignment assignmentForTuple = tuple.Item1;
                DateTime assignmentResumeDate = tuple.Item2;

                DateTime? aExpectedResumeNullable = assignmentForTuple.ExpectedResume(statusDate);

                if (aExpectedResumeNullable != null)
                {
                    result = GetResultFromResumeDates(t, assignmentResumeDate, aExpectedResumeNullable.Value);

                }
                else
                {
                    //try to guess at the resume date
                    DateTime resDate = ((_MSProject) t.GetApplication()).DateAdd(statusDate, 1, assignmentForTuple.Resource.Calendar);
                    // If that minute falls on another day, the status date ended a working period.
                    // Stepping back one minute keeps the guess on the status date's own calendar
                    // position.
                    if (statusDate.Day != resDate.Day)
                    {
                        resDate = ((_MSProject) t.GetApplication()).DateSubtract(resDate, 1, assignmentForTuple.Resource.Calendar);
                    }
                    result = GetResultFromResumeDates(t, assignmentResumeDate, resDate);
                }

                // Stops at the first failing assignment, so a task reports one reason even when
                // several assignments are off.
                if (false == result.Passed)
                {
                    return result;
                }
            }

            return result;
        }

        /// <summary>
        /// Equal dates pass. A later current resume means work is shown after the status date, and
        /// an earlier one means work was left undone before it.
        /// </summary>
        private AuditedItemResult GetResultFromResumeDates(Task t, DateTime currentResumeDate, DateTime expectedResumeDate)
        {
            var result = new AuditedItemResult();

            if (currentResumeDate > expectedResumeDate)
            {
                result.Passed = false;
                result.FailedItem = FailedItemModel.FromMSPTask(t, "Actual work after the status date", multiProjectHelper);
                return result;

            }

            if (currentResumeDate < expectedResumeDate)
            {
                result.Passed = false;
                result.FailedItem = FailedItemModel.FromMSPTask(t, "Unfinished work before the status date", multiProjectHelper);
                return result;

            }

            result.Passed = true;
            return result;
        }

        #endregion Invalid status methods

        #region Out of sequence methods

        /// <summary>
        /// Audits for out of sequence per current data date.
        /// </summary>
        /// <param name="t">The Task to audit.</param>
        public AuditedItemResult AuditForOutOfSequencePerCurrentSchedule(Task t)
        {
            if (t != null)
            {
                var result = new AuditedItemResult();

                TaskDependency[] preds = t.PredecessorDependencies(this.multiProjectHelper);
                // Stops at the first predecessor found out of sequence. Each link is judged on its
                // own by its type.
                if (preds.Any())
                {
                    foreach (TaskDependency tDep in preds)
                    {
                        if (IsDependencyOutOfSequence(tDep))
                        {
                            result.Passed = false;
                            result.FailedItem = FailedItemModel.FromMSPTask(t, "Task is out of sequence with some or all of its predecessors", this.multiProjectHelper);
                            return result;
                        }
                    }
                }

                result.Passed = true;
                return result;
            }
            else
            {
                return null;
            }
        }

        private bool IsDependencyOutOfSequence(TaskDependency tDep)
        {
            bool rV = false;

            //if we passed a valid dependency
            if (tDep != null)
            {

                //test for out of sequence
                switch (tDep.Type)
                {

                    // Finish-to-finish is out of sequence when the successor has finished and the
                    // predecessor has not.
                    case PjTaskLinkType.pjFinishToFinish:

                        //test to see if the to is finished but the from is not
                        if (!tDep.From.HasActualFinish() && tDep.To.HasActualFinish())
                        {
                            rV = true;
                        }

                        //test to see if the to is finished but the from is not
                        if (tDep.To.HasActualFinish() && !tDep.From.HasActualFinish())
                        {
                            rV = true;
                        }

                        break;

                    // Finish-to-start is out of sequence when the successor has started before the
                    // predecessor finished.
                    case PjTaskLinkType.pjFinishToStart:

                        //test to see if the to is started but the from is not finished
                        if (!tDep.From.HasActualFinish() && tDep.To.HasActualStart())
                        {
                            rV = true;
                        }

                        //test to see if the to is started but the from is not finished
                        if (tDep.To.HasActualStart() && !tDep.From.HasActualFinish())
                        {
                            rV = true;
                        }

                        break;

                    // Start-to-finish is out of sequence when the successor has finished before
                    // the predecessor started.
                    case PjTaskLinkType.pjStartToFinish:

                        //test to see if the to is finished but the from is not started
                        if (!tDep.From.HasActualStart() && tDep.To.HasActualFinish())
                        {
                            rV = true;
                        }

                        //test to see if the to is finished but the from is not started
                        if (tDep.To.HasActualFinish() && !tDep.From.HasActualStart())
                        {
                            rV = true;
                        }

                        break;

                    // Start-to-start is out of sequence when the successor has started before the
                    // predecessor.
                    case PjTaskLinkType.pjStartToStart:

                        //test to see if the to is started but the from is not
                        if (!tDep.From.HasActualStart() && tDep.To.HasActualStart())
                        {
                            rV = true;
                        }

                        //test to see if the to is started but the from is not
                        if (tDep.To.HasActualStart() && !tDep.From.HasActualStart())
                        {
                            rV = true;
                        }

                        break;

                }

                //if we didn't catch anything, check driving slack
                if (!rV)
                {
                    if (MSPDependencyUtilities.GetDrivingSlack(tDep, false) < 0)
                    {
                        rV = true;
                    }
                }
            }

            return rV;
        }

        #endregion Out of sequence methods

    }
}
