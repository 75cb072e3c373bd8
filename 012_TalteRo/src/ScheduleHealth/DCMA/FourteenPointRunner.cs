/*
 * Runs a schedule health assessment over a Microsoft Project project and collects
 * numerator/denominator tallies for each check into a FourteenPointResult. Run takes the auditable
 * task array, walks it once for the per-task and per-dependency checks on incomplete tasks, then
 * runs checks over the whole list: invalid dates, late to baseline finish, critical path and
 * baseline execution index. It then calls Calculate on the standard results and finishes with the
 * user-selected additional audits on a separately filtered task array. Every step shares the
 * progress keeper, and the additional audits reset its Value and Max. Callers raise denominators
 * themselves, while UpdateDCMAAudit raises numerators and records failed items only for items that
 * fail.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.Tasks;
using Microsoft.Office.Interop.MSProject;
using TalteRo.DependencyAnalysis;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth.DCMA
{
    /// <summary>
    /// Coordinates the auditor, settings and progress reporting, and supplies the base class with
    /// its universal task filter through the TaskIsUniversallyAuditable override.
    /// </summary>
    public class FourteenPointRunner : ScheduleAuditRunnerBase, IFourteenPointRunner
    {
        /// <summary>
        /// Performs the individual pass/fail checks; this class only decides which items reach it
        /// and keeps the counts.
        /// </summary>
        private readonly IFourteenPointAuditor fourteenPointAuditor;
        private readonly ISSILogger logger;
        /// <summary>
        /// Shared progress sink, written to by the main pass, the whole-list audits and the
        /// additional audits in turn.
        /// </summary>
        private readonly IProgressKeeper progressKeeper;   

        /// <summary>
        /// Read throughout a run for every enable flag, threshold, baseline choice and exclusion
        /// rule, so its values at call time decide what a run covers.
        /// </summary>
        public IFourteenPointSettings Settings { get; set; }

        public FourteenPointRunner(IFourteenPointSettings fourteenPointSettings, IFourteenPointAuditor fourteenPointAuditor, IMSPIntegratedProjectHelper mph, ISSILogger logger, IProgressKeeper progressKeeper)
        {
            this.Settings = fourteenPointSettings;
            this.fourteenPointAuditor = fourteenPointAuditor;
            // Stored on the base class, because the dependency enumeration and the TracePath
            // analysis both receive it.
            base.mph = mph;
            this.logger = logger;
            this.progressKeeper = progressKeeper;
        }


        /// <summary>
        /// Returns a result whose counts stay at their initial values when no auditable task array
        /// is available; progress is still set to 100 before returning.
        /// </summary>
        public FourteenPointResult Run(Microsoft.Office.Interop.MSProject.Project prj)
        {
            var result = new FourteenPointResult();
            
            progressKeeper.Value = 0;
            progressKeeper.Message = "Performing 14 Point Assessment...";

            // Settings.RunFor is passed through to the base class, which decides the scope of
            // tasks.
            Microsoft.Office.Interop.MSProject.Task[] tList = GetAuditableTaskArray(prj, Settings.RunFor);
            if (tList != null)
            {
                progressKeeper.Max = GetProgressKeeperMax(tList);

                // Running state for UpdatePercentCompleteLabel; curCount starts at 1 so the first
                // call reports the first task as done.
                double curPercent = 0;
                int curCount = 1;

                foreach (Microsoft.Office.Interop.MSProject.Task t in tList)
                {
                    // Null entries are skipped but still advance the progress value, so the loop
                    // makes exactly one increment per array slot.
                    if (t != null)
                    {
                        // Only incomplete tasks go through the checks, while UpdateCounts below
                        // still counts every non-null task, completed ones included.
                        if (t.PercentComplete < 100)
                        {
                            if(Settings.RunMissingLinksAudit)
                            {
                                // The denominator rises before the audit runs, so every inspected
                                // task is counted whether it passes or fails.
                                result.MissingLinks.Denominator++;
                                UpdateDCMAAudit(result.MissingLinks, fourteenPointAuditor.AuditForMissingLinks(t));
                            }

                            // The five dependency checks are grouped so that each task's
                            // predecessor dependencies are enumerated once for all of them.
                            if (Settings.RunSFDependenciesAudit || Settings.RunSSorFFDependenciesAudit || Settings.RunFSDependenciesAudit
                                || Settings.RunNegativeLagAudit || Settings.RunPositiveLagAudit)
                            {
                                RunDependencyAudits(ref result, t);
                            }

                            if (Settings.RunHardConstraintsAudit)
                            {
                                result.HardConstraints.Denominator++;
                                UpdateDCMAAudit(result.HardConstraints, fourteenPointAuditor.AuditForHardConstraints(t));
                            }

                            if(Settings.RunHighTotalFloatAudit)
                            {
                                result.HighTotalFloat.Denominator++;
                                UpdateDCMAAudit(result.HighTotalFloat, fourteenPointAuditor.AuditForHighTotalSlack(t, Settings.HighTotalFloatMinutesDefinition));
                            }

                            if (Settings.RunNegativeFloatAudit)
                            {
                                result.NegativeFloat.Denominator++;
                                UpdateDCMAAudit(result.NegativeFloat, fourteenPointAuditor.AuditForNegativeTotalSlack(t));
                            }

                            // Besides the universal filter, this check also skips the task types
                            // excluded by IsTaskSpecificallyAuditable.
                            if(Settings.RunHighBaselineDurationAudit 
                                && IsTaskSpecificallyAuditable(t, DCMAAuditType.HighBaselineDuration ))
                            {
                                result.HighBaselineDuration.Denominator++;
                                UpdateDCMAAudit(result.HighBaselineDuration, fourteenPointAuditor.AuditForHighBaselineDuration(t, Settings.HighBaselineDurationMinutesDefinition, Settings.SelectedBaseline));
                            }

                            // Zero-duration tasks never enter this check's denominator.
                            if (Settings.RunNoWorkOrCostAudit
                                && t.Duration > 0
                                && IsTaskSpecificallyAuditable(t, DCMAAuditType.NoWorkOrCost))
                            {
                                result.NoWorkOrCost.Denominator++;
                                UpdateDCMAAudit(result.NoWorkOrCost, fourteenPointAuditor.AuditForNoWorkAndCost(t));
                            }

                        }

                        UpdateCounts(t, result);
                    }

                    progressKeeper.IncrementProgressValue(1);
                    // Example with 200 tasks: curCount 1 gives 0.5, which Math.Round's default
                    // to-even rounding makes 0, so there is no update; curCount 2 gives 1 and the
                    // label shows 1%.
                    UpdatePercentCompleteLabel("Performing 14 Point Assessment... ", tList.Length, ref curPercent, ref curCount);

                }                                         

                // Runs over the whole array, complete tasks included, after the per-task loop.
                if(Settings.RunInvalidDatesAudit)
                {
                    RunInvalidDatesAudit(ref result, tList);
                }

                if (Settings.RunLateToBaselineFinishAudit)
                {
                    RunLateToBaselineFinishAudit(ref result, prj, tList);
                }

                // One progress increment covers both critical path checks because they share one
                // path trace.
                if (Settings.RunCriticalPathTest || Settings.RunCriticalPathLengthIndex)
                {
                    progressKeeper.Message = "Performing Critical Path Audits";
                    RunCriticalPathAudits(ref result, prj);
                    progressKeeper.IncrementProgressValue(1);
                }

                if (Settings.RunBaselineExecutionIndex)
                {
                    progressKeeper.Message = "Performing Baseline Execution Index Audit";
                    RunBaselineExecutionIndex(ref result, prj, tList);
                    progressKeeper.IncrementProgressValue(1);
                }

                // Uses reflection to call Calculate on every result property whose declared type
                // is exactly IAdvancedScheduleAuditResult; properties declared with any other type
                // are left alone.
                result.GetType().GetProperties()
                    .Where(p => p.PropertyType == typeof(IAdvancedScheduleAuditResult))
                    .Select(p => p.GetValue(result) as IAdvancedScheduleAuditResult)
                    .ToList()
                    .ForEach(r => r.Calculate());

                // Runs after the standard results are calculated, and resets the progress value
                // and maximum for its own pass.
                var additionalAuditResultsList = RunAdditionalAudits(prj);

                result.AdditionalAuditResults = new ObservableCollection<IAdvancedScheduleAuditResult>(additionalAuditResultsList);

            }

            progressKeeper.Value = 100;
            return result;
        }


        /// <summary>
        /// Changes the message only when the rounded percentage rises, so a long pass updates the
        /// label at most about a hundred times; curCount always advances by one.
        /// </summary>
        private void UpdatePercentCompleteLabel (string messageBase, int max, ref double curPercent, ref int curCount)
        {
            double newPercent = Math.Round(((double)curCount / (double)max)*100,0);
            if(newPercent > curPercent)
            {
                progressKeeper.Message = string.Format("{0} {1}%", messageBase, newPercent);
                curPercent = newPercent;
            }

            curCount++;
        }

        /// <summary>
        /// Returns an empty list when no additional audits are selected; otherwise it returns one
        /// entry per selected audit, in selection order.
        /// </summary>
        private List<IAdvancedScheduleAuditResult> RunAdditionalAudits(Microsoft.Office.Interop.MSProject.Project prj)
        {
            var additionalAuditResult = new List<IAdvancedScheduleAuditResult>();

            if(Settings.AdditionalAuditsSelected.Count > 0)
            {

                double curPercent = 0;
                int curCount = 1;

                foreach (IScheduleAudit res in Settings.AdditionalAuditsSelected)
                {
                    // Clears results from any earlier run, so counts do not build up across
                    // repeated calls.
                    res.Result?.Reset();
                }

                progressKeeper.Value = 0;
                progressKeeper.Message = "Performing Additional Audits...";
                // Starts from the plain task array rather than the base class's auditable array,
                // so summary, milestone and LOE exclusions do not apply here; only the two filters
                // below do.
                Task[] tList = MSPTaskUtilities.GetTaskArray(prj, Settings.RunFor);
                if (tList != null)
                {

                    if (Settings.ExcludeInactiveTasks)
                    {
                        tList = tList.Where(t => t.IsActive()).ToArray();
                    }

                    if (Settings.ObserveExclusionFlag)
                    {
                        var f = Settings.ExclusionFlagField;
                        // Keeps only tasks whose flag field reads "No" in any case, whereas the
                        // main pass drops only "Yes"; a field holding any other text is audited
                        // there but not here.
                        tList = tList.Where(t => t.GetField(f).Equals("No", StringComparison.InvariantCultureIgnoreCase)).ToArray();
                    }

                    progressKeeper.Max = tList.Length;
                    foreach (var t in tList)
                    {
                        foreach (IScheduleAudit res in Settings.AdditionalAuditsSelected)
                        {

                            // Each audit is dispatched by its InspectionObject: task audits see
                            // each task once.
                            if (res.InspectionObject == InspectionObjectType.Tasks)
                            {
                                var resT = res as TaskScheduleAudit;
                                if (resT.ItemIsAuditable(t))
                                {
                                    resT.Run(t);
                                }
                            }

                            // Dependency audits see each predecessor dependency of each task in
                            // the array, so a link is reached through its successor task.
                            if (res.InspectionObject == InspectionObjectType.Dependencies)
                            {
                                var tdrT = res as DependencyScheduleAudit;
                                foreach (var td in t.PredecessorDependencies(mph))
                                {
                                    if (tdrT.ItemIsAuditable(td))
                                    {
                                        tdrT.Run(td);
                                    }
                                }
                            }

                        }
                        progressKeeper.IncrementProgressValue(1);
                        UpdatePercentCompleteLabel("Performing Additional Audits...", tList.Length, ref curPercent, ref curCount);
                    }

                    // Results are calculated only after every task has been visited, so each
                    // audit's totals are complete.
                    foreach (IScheduleAudit res in Settings.AdditionalAuditsSelected)
                    {
                        res.Result?.Calculate();
                        additionalAuditResult.Add(res.Result);
                    }
                }


            }

            return additionalAuditResult;
        }

        /// <summary>
        /// One progress step per task in the main loop.
        /// </summary>
        private int GetProgressKeeperMax(Microsoft.Office.Interop.MSProject.Task[] tList)
        {
            
            return tList.Length;
        }

        /// <summary>
        /// A passing item changes nothing here; the caller has already counted it in the
        /// denominator.
        /// </summary>
        private void UpdateDCMAAudit(IAdvancedScheduleAuditResult dcmaAuditResult, AuditedItemResult atr)
        {
            if(!atr.Passed)
            {
                dcmaAuditResult.Numerator++;
                dcmaAuditResult.FailedItems.Add(atr.FailedItem);
            }
        }

        /// <summary>
        /// Counts every non-null task in the array. The baseline count always checks the first
        /// baseline, not Settings.SelectedBaseline.
        /// </summary>
        private void UpdateCounts(Microsoft.Office.Interop.MSProject.Task t, FourteenPointResult result)
        {
            result.TotalTasksInspected++;
            if (t.HasBaseline(PjBaselines.pjBaseline))
            {
                result.BaselinedTasksInspected++;
            }

            if (t.PercentComplete < 100)
            {
                result.IncompleteTasksInspected++;
            }
            else
            {
                result.CompletedTasksInspected++;
            }
        }

        private void PrintResults(FourteenPointResult result)
        {

        }


        /// <summary>
        /// The denominator is set, not accumulated, to the full array length, so this check covers
        /// complete tasks as well as incomplete ones.
        /// </summary>
        private void RunInvalidDatesAudit(ref FourteenPointResult result, Microsoft.Office.Interop.MSProject.Task[] tList)
        {
            result.InvalidDates.Denominator = tList.Length;
            foreach (var t in tList)
            {
                UpdateDCMAAudit(result.InvalidDates, fourteenPointAuditor.AuditForInvalidDates(t));
                progressKeeper.IncrementProgressValue(1);
            }
        }



        /// <summary>
        /// The denominator counts only tasks that have the selected baseline and whose baseline
        /// finish falls on or before the project status date. Example: 10 tasks, 7 baselined, 4 due
        /// by the status date gives a denominator of 4.
        /// </summary>
        private void RunLateToBaselineFinishAudit(ref FourteenPointResult result, Microsoft.Office.Interop.MSProject.Project prj, Microsoft.Office.Interop.MSProject.Task[] tList)
        {

            var bl = (Microsoft.Office.Interop.MSProject.PjBaselines)Settings.SelectedBaseline;
            tList = tList.Where(t => t.HasBaseline(bl)).ToArray();

            var statusDate = prj.ProjectStatusDate();
            // When the baseline finish is null, the lifted comparison yields false, so such tasks
            // drop out of the list as well.
            tList = tList.Where(t => t.GetBaselineFinish(bl) <= statusDate).ToArray();

            result.LateToBaselineFinish.Denominator = tList.Length;

            foreach (var t in tList)
            {                
                UpdateDCMAAudit(result.LateToBaselineFinish, fourteenPointAuditor.AuditForMissingBaselineFinish(t, Settings.SelectedBaseline));
                progressKeeper.IncrementProgressValue(1);
            }
        }

        /// <summary>
        /// The numerator counts every non-summary task with an actual finish, whatever its date.
        /// The denominator adds tasks whose baseline finish is due by the status date to tasks with
        /// no baseline finish. Example: 20 finished, 18 due and 3 missing gives 20 over 21.
        /// </summary>
        private void RunBaselineExecutionIndex(ref FourteenPointResult result, Microsoft.Office.Interop.MSProject.Project prj, Task[] tList)
        {

            Task[] ttList = tList.Where(t => t.Summary == false).ToArray();
            Task[] tFinishedList = ttList.Where(t => t.HasActualFinish()).ToArray();

            var statusDate = prj.ProjectStatusDate();

            var bl = (Microsoft.Office.Interop.MSProject.PjBaselines)Settings.SelectedBaseline;
            // A null baseline finish compares false here, which is why those tasks are counted
            // separately on the next line.
            int tWithBEICandidatesCount = ttList.Where(t => t.GetBaselineFinish(bl) <= statusDate).Count();
            int tWithMissingBlFinishCount = ttList.Where(t => t.GetBaselineFinish(bl) == null).Count();

            result.BaselineExecutionIndex.Numerator = tFinishedList.Length;
            result.BaselineExecutionIndex.Denominator = tWithBEICandidatesCount + tWithMissingBlFinishCount;
        }


        /// <summary>
        /// Finds one focus task, traces its driving path once, and feeds that path to both the
        /// critical path test and the length index.
        /// </summary>
        private void RunCriticalPathAudits(ref FourteenPointResult result, Microsoft.Office.Interop.MSProject.Project prj)
        {

            Microsoft.Office.Interop.MSProject.Task criticalPathFocusTask = null;

            //Find the critical path focus task, based on the settings
            switch (Settings.CriticalPathSettings.CriticalPathMethod)
            {
                // Scans the master project's tasks and then each subproject's source tasks,
                // keeping the qualifying critical task with the latest scheduled finish.
                case CriticalPathIdentificationMethod.MSProjectCriticalField:
                    foreach (Microsoft.Office.Interop.MSProject.Task t in prj.Tasks)
                    {
                        GetMostCriticalTask(t, ref criticalPathFocusTask);
                    }
                    if (prj.Subprojects.Count > 0)
                    {
                        foreach (Subproject sp in prj.Subprojects)
                        {
                            foreach (Microsoft.Office.Interop.MSProject.Task t in sp.SourceProject.Tasks)
                            {
                                GetMostCriticalTask(t, ref criticalPathFocusTask);
                            }
                        }
                    }

                    break;

                case CriticalPathIdentificationMethod.ExplicitItem:
                    // Looks up the task by the unique ID given in the settings.
                    criticalPathFocusTask = prj.Tasks.UniqueID[Settings.CriticalPathSettings.PathFocusTaskUniqueID];
                    break;

                case CriticalPathIdentificationMethod.SelectedItem:
                    // Uses the first task currently selected in the Project application, so the
                    // result depends on the user's selection at run time.
                    criticalPathFocusTask = prj.Application.FirstSelectedTask();
                    break;

            }

            TracePath path = null;
            double pathEndMinutesTotal = 0;
            // Without a focus task no path is traced, and pathEndMinutesTotal stays at 0.
            if (criticalPathFocusTask != null)
            {
                path = new TracePath(logger, TraceToolsSettings.GetSimpleTraceSettings(), mph);
                path.PathFocusTask = criticalPathFocusTask;
                path.RunPathAnalysis();
                pathEndMinutesTotal = path.EndToEndDuration;

            }

            if (Settings.RunCriticalPathTest)
            {    //Critical path test
                if (path != null)
                {
                    result.CriticalPathTest = fourteenPointAuditor.RunCriticalPathTest(path);                    
                    result.CriticalPathTest.Path = path;
                }
                else
                {
                    // A missing path still yields a test result, flagged with HasError rather than
                    // left unset.
                    result.CriticalPathTest = new CriticalPathTestResult();
                    result.CriticalPathTest.HasError = true;
                }
            }

            // Without a path the length index is left as it was, with no error flag.
            if (Settings.RunCriticalPathLengthIndex && path!=null)
            {

                result.CriticalPathLengthIndex.PathFocusTaskInfo = MSPSimpleTask.FromTask(path.PathFocusTask);    
                result.CriticalPathLengthIndex.PathTotalFloat = path.PathFocusTask.TotalSlack;
                result.CriticalPathLengthIndex.PathLength = pathEndMinutesTotal;
                result.CriticalPathLengthIndex.Result.Denominator = pathEndMinutesTotal;
                // The numerator is the path length plus the focus task's total slack, and the
                // denominator is the path length. Example: a length of 4800 and slack of 480 give
                // 5280 over 4800.
                result.CriticalPathLengthIndex.Result.Numerator = pathEndMinutesTotal + path.PathFocusTask.TotalSlack;


            }

        }

        /// <summary>
        /// A candidate must be critical, not a summary, not external, and have a non-blank
        /// predecessor list. A later candidate replaces the current one only when it finishes
        /// strictly later, so on ties the first one seen is kept.
        /// </summary>
        private void GetMostCriticalTask(Microsoft.Office.Interop.MSProject.Task t, ref Microsoft.Office.Interop.MSProject.Task criticalPathFocusTask )
        {
            if (t != null && t.Critical == true && t.Summary == false && t.ExternalTask == false && !string.IsNullOrWhiteSpace(t.Predecessors))
            {
                if (criticalPathFocusTask != null)
                {
                    if(t.ScheduledFinish > criticalPathFocusTask.ScheduledFinish)
                    {
                        criticalPathFocusTask = t;
                    }
                }
                else
                {
                    criticalPathFocusTask = t;
                }
            }
        }

        /// <summary>
        /// Each predecessor dependency raises the denominator of every enabled check, so a task
        /// with three predecessors adds 3 to each.
        /// </summary>
        private void RunDependencyAudits(ref FourteenPointResult result, Microsoft.Office.Interop.MSProject.Task t)
        {

            foreach (TaskDependency td in t.PredecessorDependencies(mph))
            {
                if (Settings.RunNegativeLagAudit)
                {
                    result.NegativeLag.Denominator++;
                    UpdateDCMAAudit(result.NegativeLag, fourteenPointAuditor.AuditForDependencyWithNegativeLag(td));
                }

                if (Settings.RunPositiveLagAudit)
                {
                    result.PositiveLag.Denominator++;
                    UpdateDCMAAudit(result.PositiveLag, fourteenPointAuditor.AuditForDependencyWithPositiveLag(td));
                }

                if (Settings.RunSFDependenciesAudit)
                {
                    result.StartToFinishDependencies.Denominator++;
                    UpdateDCMAAudit(result.StartToFinishDependencies, fourteenPointAuditor.AuditForSFDependencyType(td));
                }

                if (Settings.RunSSorFFDependenciesAudit)
                {
                    result.SSorFFDependencies.Denominator++;
                    UpdateDCMAAudit(result.SSorFFDependencies, fourteenPointAuditor.AuditForSSorFFDependencyType(td));
                }

                // Unlike the other checks, the numerator here counts matching finish-to-start
                // links rather than failures, and no failed items are recorded.
                if(Settings.RunFSDependenciesAudit)
                {
                    result.FinishToStartDependencies.Denominator++;
                    if (td.Type == PjTaskLinkType.pjFinishToStart)
                    {
                        result.FinishToStartDependencies.Numerator++;
                    }
                }                
            }

        }

        /// <summary>
        /// Summary tasks are always excluded. Milestones, LOE tasks, inactive tasks and tasks
        /// flagged "Yes" in any case are excluded only when their setting is on.
        /// </summary>
        protected override bool TaskIsUniversallyAuditable(Microsoft.Office.Interop.MSProject.Task t)
        {
            if (t.Summary)
            {
                return false;
            }

            if (this.Settings.ExcludeMilestones)
            {
                if (t.Milestone)
                {
                    return false;
                }
            }

            if (this.Settings.ExcludeLOEs)
            {
                if (t.IsTaskType(Settings.LOETaskDefinition))
                {
                    return false;
                }
            }

            if (Settings.ExcludeInactiveTasks)
            {
                if (!t.IsActive())
                {
                    return false;
                }
            }

            if (Settings.ObserveExclusionFlag)
            {
                var f = Settings.ExclusionFlagField;
                if (t.GetField(f).Equals("Yes", StringComparison.InvariantCultureIgnoreCase))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Applies extra exclusions for two checks. High baseline duration skips planning packages,
        /// SVTs and schedule margins; no work or cost skips schedule margins and SVTs. Every other
        /// audit type returns true.
        /// </summary>
        private bool IsTaskSpecificallyAuditable(Microsoft.Office.Interop.MSProject.Task t, DCMAAuditType audit)
        {

            bool result = true;

            switch (audit)
            {
                case DCMAAuditType.HighBaselineDuration:
                    if (Settings.ExcludePlanningPackages && t.IsTaskType(Settings.PlannningPackageTaskDefinition))
                    {
                        result = false;
                    }
                    if (Settings.ExcludeSVTs && t.IsTaskType(Settings.SVTTaskDefinition))
                    {
                        result = false;
                    }
                    if (Settings.ExcludeScheduleMargins && t.IsTaskType(Settings.ScheduleMarginTaskDefinition))
                    {
                        result = false;
                    }

                    break;

                case DCMAAuditType.NoWorkOrCost:
                    if (Settings.ExcludeScheduleMargins && t.IsTaskType(Settings.ScheduleMarginTaskDefinition))
                    {
                        result = false;
                    }
                    if (Settings.ExcludeSVTs && t.IsTaskType(Settings.SVTTaskDefinition))
                    {
                        result = false;
                    }

                    break;

                case DCMAAuditType.MissingLinks:
                    break;

                case DCMAAuditType.NegativeLag:
                    break;

                case DCMAAuditType.PositiveLag:
                    break;

                case DCMAAuditType.StartToFinishDependencies:
                    break;

                case DCMAAuditType.SSorFFDependencies:
                    break;

                case DCMAAuditType.FinishToStartDependencies:
                    break;

                case DCMAAuditType.HardConstraints:
                    break;

                case DCMAAuditType.HighTotalFloat:
                    break;

                case DCMAAuditType.NegativeFloat:
                    break;

                case DCMAAuditType.LateToBaselineFinish:
                    break;

                case DCMAAuditType.CriticalPathTest:
                    break;

                case DCMAAuditType.CriticalPathLengthIndex:
                    break;

                case DCMAAuditType.BaselineExecutionIndex:
                    break;

            }

            return result;

        }    

    }

}
