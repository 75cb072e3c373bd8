/*
 * Runs a Monte Carlo schedule risk assessment and a one-task-at-a-time sensitivity analysis on an
 * MS Project schedule. Each run filters the project to flagged, incomplete key events and walks
 * back through their incomplete predecessors, bridging inactive tasks. From these it builds a
 * ScheduleRiskNetwork whose tasks carry uncertainty, risk or opportunity and correlation details
 * read from configured fields. In topological order, one forward pass recomputes every start from
 * links and constraints and every finish through the task calendar. The SRA samples durations and
 * occurrences each iteration and counts key event finish dates; the sensitivity run changes one
 * task per case and records how far key events shift.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using Microsoft.Practices.ObjectBuilder2;
using CyraVik.Common.ProgressIndication;
using MSP = Microsoft.Office.Interop.MSProject;
using MSPU = MSProjectUtilities;
using MSProjectUtilities;
using TalteRo.DependencyAnalysis.DirectionalPath;

namespace TalteRo.RiskAssessments
{
    public partial class BRASATECScheduleRiskTool : IDisposable
    {
        /// <summary>
        /// Progress sink shared by every phase; each phase resets Value, sets Max to its own step
        /// count and increments by one per processed step.
        /// </summary>
        private readonly IProgressKeeper _pk;

        /// <summary>
        /// COM application handle used for all calendar arithmetic (DateAdd, DateSubtract,
        /// DateDifference) and for the view, filter and selection calls; set to null in Dispose.
        /// </summary>
        private MSP.Application _prjApp;
        /// <summary>
        /// Project being analysed; set by each run method before BuildSRANetwork and the field
        /// readers use it.
        /// </summary>
        private MSP.Project _prj;

        /// <summary>
        /// Floor for a task's start in the forward pass when it has no actual start and no
        /// predecessor pushes it later; read from the application's active project, not from the
        /// project argument.
        /// </summary>
        private DateTime _projectStartDate;

        /// <summary>
        /// Selects which details are read from task fields (probability, most-likely duration and
        /// correlation only for SRA) and is passed to GetIsRiskOrOpportunity and IsValid checks.
        /// </summary>
        private RiskAssessmentType _assessmentRunning;

        /// <summary>
        /// Field mappings and options; created fresh for each tool and disposed with it.
        /// </summary>
        public BRASATECScheduleRiskToolSettings Settings { get; }

        public BRASATECScheduleRiskTool(IMSPHelper helper, IProgressKeeper pk)
        {
            // _mph resolves task unique IDs and external link sources while the network is built.
            _mph = helper.MultiProject;
            _prjApp = helper.Application;
            _pk = pk;
            Settings = new BRASATECScheduleRiskToolSettings();
        }

        //Monte-Carlo Simulations
        public TotalSRA_Result RunScheduleRiskAssessment(MSP.Project prj, int iterationCount)
        {
            // Unseeded generator, so repeated runs give different samples.
            return RunScheduleRiskAssessment(prj, iterationCount, new Random ());
        }

        //Monte-Carlo Simulations - with specified seed
        public TotalSRA_Result RunScheduleRiskAssessment(MSP.Project prj, int iterationCount, int seed)
        {
            // A fixed seed lets repeated runs on an unchanged project and settings draw the same
            // sequence, since every random draw in a run comes from this one generator in a fixed
            // order.
            return RunScheduleRiskAssessment(prj, iterationCount, new Random(seed));
        }

        //Monte-Carlo Simulations - with specified random number generator
        private TotalSRA_Result RunScheduleRiskAssessment(MSP.Project prj, int iterationCount, Random random)
        {
            // Zero or negative counts are rejected before any project or view state is touched.
            if (iterationCount < 1)
            {
                throw new ArgumentOutOfRangeException("iterationCount");
            }

            // The helpers read _prj, _assessmentRunning and _projectStartDate, so all three must
            // be set before BuildSRANetwork runs.
            _prj = prj;

            _assessmentRunning = RiskAssessmentType.SRA;

            _projectStartDate = _prjApp.ActiveProject.ProjectStart;

            Stopwatch sw = Stopwatch.StartNew();

            ScheduleRiskNetwork scheduleRiskNetwork = BuildSRANetwork();
            // Topological order puts every predecessor before its successors, which lets
            // SimulateDurationChangesToNetwork settle each task in a single pass.
            List<ScheduleRiskNetworkTask> orderedNetworkTasks = scheduleRiskNetwork.GetTopologicallyOrderedNetwork();

            //Assign risk occurance information - done up front so that score variation modes work correctly
            if (Settings.RO_OccuranceMode == RiskOrOpportunityOccuranceMode.ExactPercentageOverall)
            {
                //Setup risk and opportunity occurance lists
                foreach (var networkTask in orderedNetworkTasks.Where(x => x.GetIsRiskOrOpportunity(_assessmentRunning)))
                {
                    // In this mode each risk or opportunity fixes before the loop which iteration
                    // indexes it occurs in; ModelRiskOrOpportunityForSRA later only checks whether
                    // i is in that set, so the share of occurrences is set up front rather than
                    // left to each draw.
                    networkTask.RiskOrOpportunityDetails.SetRandomIterations(iterationCount, random);
                }
            }

            //Ready correlation groups if correlations are being included
            Dictionary<string, CorrelationGroup> correlationGroups = null;
            // Groups are built only when correlation is enabled; otherwise correlationGroups stays
            // null and every task samples independently.
            if (Settings.IncludeCorrelationInSRA)
            {
                correlationGroups = EstablishCorrelatedGroupsForSRA(orderedNetworkTasks);
            }

            //Monte Carlo
            _pk.Value = 0;
            _pk.SetMessage("Performing Schedule Risk Assessment...");
            // Progress counts iterations.
            _pk.Max = iterationCount;

            for (int i = 0; i < iterationCount; i++)
            {
                // Each group draws its shared standard normal for this iteration before any task
                // is sampled, so every task in a group sees the same driver value within the
                // iteration.
                if (Settings.IncludeCorrelationInSRA && correlationGroups != null)
                {
                    foreach (CorrelationGroup correlationGroup in correlationGroups.Values)
                    {
                        correlationGroup.BeginIteration(random);
                    }
                }

                // Holds the R/O IDs that have already occurred in this iteration, so later tasks
                // sharing an ID follow CommonRO_Behavior; a new set is made each iteration.
                var risksTurnedOn = new HashSet<string> ();

                foreach (var networkTask in orderedNetworkTasks)
                {
                    // Uncertainty is modelled before the R/O step, so an R/O that occurs
                    // overwrites any duration the uncertainty step just set on the same task.
                    ModelDurationUncertaintyForSRA(networkTask, random);
                    ModelRiskOrOpportunityForSRA(random, i, networkTask, risksTurnedOn);
                }

                // Full forward pass with no start task, so every task's dates are recomputed from
                // this iteration's durations.
                SimulateDurationChangesToNetwork(orderedNetworkTasks);

                // Reads this iteration's key event finishes, so it has to run before
                // ResetNetworkTasks.
                RecordKeyEventDates(scheduleRiskNetwork);

                // Runs after the dates are recorded, as the last step that touches this
                // iteration's task values.
                scheduleRiskNetwork.ResetNetworkTasks();

                _pk.IncrementProgressValue(1, "");
            }

            sw.Stop();

            // Key events now hold per-date hit counts across all iterations; these, the iteration
            // count, the R/O setting and the elapsed milliseconds build the result.
            return TotalSRA_Result.BuildResult(scheduleRiskNetwork.KeyEvents.Values, 
                                                                iterationCount, 
                                                                Settings.IncludeRisksAndOpportunitiesInAnalyses, 
                                                                sw.ElapsedMilliseconds);
        }

        /// <summary>
        /// Builds one CorrelationGroup per distinct correlation code, compared ordinally and so
        /// case-sensitively, and attaches it to each qualifying task. A task qualifies only with a
        /// non-blank code, a non-zero coefficient and duration uncertainty, and if it is also an
        /// R/O only with zero original remaining duration, the same condition under which
        /// ModelDurationUncertaintyForSRA samples it. Other tasks keep a null group and sample
        /// independently. Example: three tasks coded A and one coded B give two groups, with A
        /// shared by three tasks.
        /// </summary>
        private Dictionary<string, CorrelationGroup> EstablishCorrelatedGroupsForSRA(List<ScheduleRiskNetworkTask> orderedNetworkTasks)
        {
            Dictionary<string, CorrelationGroup> correlationGroups = null;

            correlationGroups = new Dictionary<string, CorrelationGroup>(StringComparer.Ordinal);
            foreach (var networkTask in orderedNetworkTasks)
            {
                if (!string.IsNullOrWhiteSpace(networkTask.CorrelationCode) &&
                    networkTask.CorrelationCoefficient != 0 &&
                    networkTask.GetHasDurationUncertainty(RiskAssessmentType.SRA))
                {
                    if (!networkTask.GetIsRiskOrOpportunity(RiskAssessmentType.SRA) ||
                        networkTask.OriginalRemainingDuration == 0)
                    {
                        CorrelationGroup correlationGroup;
                        // The first task with a code creates the group; later tasks with the same
                        // code reuse it.
                        if (!correlationGroups.TryGetValue(networkTask.CorrelationCode, out correlationGroup))
                        {
                            correlationGroup = new CorrelationGroup();
                            correlationGroups.Add(networkTask.CorrelationCode, correlationGroup);
                        }

                        networkTask.CorrelationGroup = correlationGroup;
                    }
                }
            }

            return correlationGroups;
        }

        //Sensitivity Analysis
        public TotalSensitivityResult RunSensitivityAnalysis(MSP.Project prj)
        {
            // Same setup as the SRA, but with Sensitivity running no probability, most-likely
            // duration, distribution mode or correlation is read from the fields.
            _prj = prj;

            _assessmentRunning = RiskAssessmentType.Sensitivity;
            _projectStartDate = _prjApp.ActiveProject.ProjectStart;

            Stopwatch sw = Stopwatch.StartNew();

            ScheduleRiskNetwork scheduleRiskNetwork = BuildSRANetwork();
            List<ScheduleRiskNetworkTask> orderedNetworkTasks = scheduleRiskNetwork.GetTopologicallyOrderedNetwork();

            _pk.Value = 0;
            _pk.SetMessage("Performing Sensitivity Analysis...");
            // Progress counts network tasks, one step per task whatever number of cases that task
            // runs.
            _pk.Max = orderedNetworkTasks.Count;

            foreach (var networkTask in orderedNetworkTasks)
            {
                var isRiskOrOpp = networkTask.GetIsRiskOrOpportunity(_assessmentRunning);
                // Best and worst case each get their own pass; both update one shared sensitivity
                // entry per key event, because GetSensitivity reuses an existing non-R/O entry.
                if (networkTask.GetHasDurationUncertainty(_assessmentRunning))
                {
                    if (!isRiskOrOpp || networkTask.OriginalRemainingDuration == 0)
                    {
                        GetSensitivity(scheduleRiskNetwork, orderedNetworkTasks, networkTask, true, false);
                        GetSensitivity(scheduleRiskNetwork, orderedNetworkTasks, networkTask, false, false);
                    }
                }

                // R/O cases run only when the setting includes them, and each of their cases
                // creates new entries instead of merging with the duration entries.
                if (isRiskOrOpp && Settings.IncludeRisksAndOpportunitiesInAnalyses)
                {
                    // An R/O on a zero-duration task with its own best/worst range is tested at
                    // both ends, giving separate '(BC)' and '(WC)' entries; any other R/O is
                    // tested once at its impact duration, passed with bestCase true.
                    if (networkTask.RiskOrOpportunityDetails.UsesDurationUncertainty && networkTask.OriginalRemainingDuration == 0)
                    {
                        GetSensitivity(scheduleRiskNetwork, orderedNetworkTasks, networkTask, true, true, true);
                        GetSensitivity(scheduleRiskNetwork, orderedNetworkTasks, networkTask, false, true, true);
                    }
                    else
                    {
                        GetSensitivity(scheduleRiskNetwork, orderedNetworkTasks, networkTask, true, true);
                    }
                }

                _pk.IncrementProgressValue(1, "");
            }

            sw.Stop();


            // The result starts with one entry per key event; the loop below fills their
            // SensitiveTasks lists.
            TotalSensitivityResult sensitivityResult = TotalSensitivityResult.BuildResults(scheduleRiskNetwork.KeyEvents.Values, sw.ElapsedMilliseconds);

            // Only tasks that moved at least one key event hold sensitivities.
            foreach (var networkTask in scheduleRiskNetwork.NetworkTasks.Values.Where(x => x.Sensitivities.Count > 0).ToList())
            {
                foreach (var si in networkTask.Sensitivities)
                {
                    // Duration labels are formatted against the analysed project before the
                    // entries are handed out.
                    si.SetDurationLabels(_prj);
                    // Each sensitivity is appended to the result of the key event it measured,
                    // matched by unique ID.
                    sensitivityResult.KeyEventResults.FirstOrDefault(x => x.KeyEvent.UniqueID == si.KeyEvent.UniqueID).SensitiveTasks.Add(si);
                }
            }

            // Replaces each list with a copy sorted by TotalSensitivity, largest first.
            sensitivityResult.KeyEventResults.ForEach(x => x.SensitiveTasks = new System.Collections.ObjectModel.ObservableCollection<NetworkTaskSensitivityInfo>( x.SensitiveTasks.OrderByDescending(y => y.TotalSensitivity)));

            return sensitivityResult;
        }

        /// <summary>
        /// Applies one test duration to a single task, reruns the forward pass from that task and
        /// records every key event whose finish differs from its original finish. The test duration
        /// is the task's best or worst case for plain uncertainty, the R/O's best or worst case
        /// when checkDurationUncertaintyForRiskOrOpp is set and the R/O uses uncertainty, and
        /// otherwise the R/O impact duration. Key events that do not move get no entry.
        /// </summary>
        private void GetSensitivity(ScheduleRiskNetwork scheduleRiskNetwork, 
                                    List<ScheduleRiskNetworkTask> orderedNetworkTasks, 
                                    ScheduleRiskNetworkTask networkTask, 
                                    bool bestCase, 
                                    bool isRiskOrOpp,
                                    bool checkDurationUncertaintyForRiskOrOpp = false)
        {
            if(!isRiskOrOpp)
            {
                networkTask.CurrentRemainingDuration = bestCase ? networkTask.DurationUncertaintyDetails.BestCaseDuration : networkTask.DurationUncertaintyDetails.WorstCaseDuration;
            }
            else
            {
                if (checkDurationUncertaintyForRiskOrOpp && networkTask.RiskOrOpportunityDetails.UsesDurationUncertainty)
                {
                    networkTask.CurrentRemainingDuration = bestCase ? networkTask.RiskOrOpportunityDetails.BestCaseDuration : networkTask.RiskOrOpportunityDetails.WorstCaseDuration;                    
                }
                else
                {
                    networkTask.CurrentRemainingDuration = networkTask.RiskOrOpportunityDetails.ImpactDuration;
                }
            }
            
            // Passing the changed task lets the pass skip everything before it in topological
            // order, since none of those tasks can be its successors.
            SimulateDurationChangesToNetwork(orderedNetworkTasks, networkTask);

            foreach (var keyEvent in scheduleRiskNetwork.KeyEvents.Values)
            {
                // The key event's network task holds this case's finish; the KeyEventActivity
                // holds the baseline OriginalFinish.
                var analysisKeyEvent = scheduleRiskNetwork.NetworkTasks[keyEvent.UniqueID];
                var keyEventFinish = analysisKeyEvent.CurrentFinish;

                if (keyEventFinish != keyEvent.OriginalFinish)
                {
                    var isRisk = false;
                    int sensRisk;

                    // A later finish counts as risk and an earlier one as opportunity;
                    // DateDifference is always called from the earlier to the later date, so the
                    // working-minute gap is positive. Example: a finish moving from Monday 17:00
                    // to Tuesday 17:00 on an 8-hour working day gives 480.
                    if (keyEventFinish > keyEvent.OriginalFinish)
                    {
                        isRisk = true;
                        sensRisk = _prjApp.DateDifference(keyEvent.OriginalFinish, keyEventFinish, analysisKeyEvent.TaskCalendar);
                    }
                    else
                    {
                        sensRisk = _prjApp.DateDifference(keyEventFinish, keyEvent.OriginalFinish, analysisKeyEvent.TaskCalendar);
                    }

                    // Existing entry for this task and key event, if an earlier case already
                    // created one.
                    var sensitivity = networkTask.Sensitivities.Where(x => x.KeyEvent.UniqueID == keyEvent.UniqueID).FirstOrDefault();

                    // R/O cases always get a new entry; a plain duration task reuses the entry
                    // from its best-case pass, so best and worst land in one record.
                    if (isRiskOrOpp || sensitivity == null)
                    {
                        sensitivity = new NetworkTaskSensitivityInfo(keyEvent, networkTask);
                        if (isRiskOrOpp)
                        {
                            sensitivity.Name = "R/O - " + networkTask.RiskOrOpportunityDetails.RO_ID;
                        }
                        else
                        {
                            sensitivity.Name = networkTask.MSPTask.Name;
                        }

                        // Both finishes start at the baseline, so the case not tested in this pass
                        // keeps the original date.
                        sensitivity.KeyEventFinishWhenOnBestCaseDuration = keyEvent.OriginalFinish;
                        sensitivity.KeyEventFinishWhenOnWorstCaseDuration = keyEvent.OriginalFinish;

                        networkTask.Sensitivities.Add(sensitivity);

                        if ((isRiskOrOpp && networkTask.RiskOrOpportunityDetails.UsesDurationUncertainty) &&
                            checkDurationUncertaintyForRiskOrOpp)
                        {
                            // The suffix tells apart the two entries made for an R/O tested at
                            // both ends.
                            sensitivity.Name += bestCase ? " (BC)" : " (WC)";
                        }
                    }

                    if (bestCase)
                    {
                        sensitivity.KeyEventFinishWhenOnBestCaseDuration = keyEventFinish;
                    }
                    else
                    {
                        sensitivity.KeyEventFinishWhenOnWorstCaseDuration = keyEventFinish;
                    }

                    // Each pass writes one side only, so the best case can fill OpportunityMinutes
                    // and the worst case RiskMinutes on the same entry; a second pass moving the
                    // same way overwrites the first value.
                    if (isRisk)
                    {
                        sensitivity.RiskMinutes = sensRisk;
                    }
                    else
                    {
                        sensitivity.OpportunityMinutes = sensRisk;
                    }
                }
            }

            // Called at the end of every case, including cases that moved no key event.
            scheduleRiskNetwork.ResetNetworkTasks();
        }

        /// <summary>
        /// Builds a histogram of finish dates per key event: .Date drops the time of day and the
        /// count for that date goes up by one. Example: if three of five iterations finish a key
        /// event on the same day, that date ends with a count of 3.
        /// </summary>
        private static void RecordKeyEventDates(ScheduleRiskNetwork scheduleRiskNetwork)
        {
            foreach (var keyEvent in scheduleRiskNetwork.KeyEvents.Values)
            {
                DateTime dateHit = scheduleRiskNetwork.NetworkTasks[keyEvent.UniqueID].CurrentFinish.Date;

                int timesHit;
                if (keyEvent.DatesHit.TryGetValue(dateHit, out timesHit))
                {
                    keyEvent.DatesHit[dateHit] = timesHit + 1;
                }
                else
                {
                    keyEvent.DatesHit.Add(dateHit, 1);
                }
            }
        }

        /// <summary>
        /// Forward pass over tasks in topological order. A task's start is the project start, or
        /// its original start if it has actually started, pushed later by any predecessor link and
        /// then by its constraint; its finish adds CurrentTotalDuration to the start through the
        /// task calendar. With startTask null every task is recomputed. With a startTask, earlier
        /// tasks are skipped, the start task keeps its current start and only gets a new finish,
        /// and all later tasks are fully recomputed.
        /// </summary>
        private void SimulateDurationChangesToNetwork(List<ScheduleRiskNetworkTask> orderedNetworkTasks,
                                                      ScheduleRiskNetworkTask startTask = null)
        {
            bool performCalculation;
            if (startTask == null)
            {
                performCalculation = true;
            }
            else
            {
                performCalculation = false;
            }

            foreach (ScheduleRiskNetworkTask networkTask in orderedNetworkTasks)
            {
                if (performCalculation)
                {
                    DateTime start = _projectStartDate;
                    // A started task cannot begin before its actual start, so its original start
                    // replaces the project start as the floor.
                    if (networkTask.HasActualStart)
                    {
                        start = networkTask.OriginalStart;
                    }

                    // The start takes the latest of all predecessor-driven dates, since each link
                    // only sets a lower bound.
                    foreach (ScheduleRiskNetworkDependency dep in networkTask.BackwardDependencies.Values)
                    {                        
                        DateTime relationshipStart = GetRelationshipDrivenStart(dep);
                        
                        if (relationshipStart > start)
                        {
                            start = relationshipStart;
                        }
                    }

                    // The constraint is applied after the links, so it can only push the start
                    // later.
                    start = ApplyStartConstraint(networkTask, start);

                    networkTask.CurrentStart = start;
                }
                else if (networkTask.UniqueID == startTask.UniqueID)
                {
                    // Calculation switches on only after this task's start step was skipped, so
                    // its start stays as is while the finish step below picks up its new duration.
                    performCalculation = true;
                }

                if (performCalculation)
                {
                    // DateAdd counts the duration in working minutes of the task calendar, so
                    // non-working time is stepped over.
                    networkTask.CurrentFinish = _prjApp.DateAdd(networkTask.CurrentStart, networkTask.CurrentTotalDuration, networkTask.TaskCalendar);
                }
            }
        }

        /// <summary>
        /// Samples one task's remaining duration for this iteration. It applies only to tasks with
        /// duration uncertainty that are not an R/O, or are an R/O with zero original remaining
        /// duration. Correlated tasks mix the group's shared normal with an optional independent
        /// normal and map the result to a probability; all others draw straight from their
        /// distribution.
        /// </summary>
        private void ModelDurationUncertaintyForSRA(ScheduleRiskNetworkTask networkTask, Random random)
        {
            if (networkTask.GetHasDurationUncertainty(RiskAssessmentType.SRA))
            {
                if (!networkTask.GetIsRiskOrOpportunity(RiskAssessmentType.SRA) ||
                    networkTask.OriginalRemainingDuration == 0)
                {
                    CorrelationGroup correlationGroup = networkTask.CorrelationGroup;
                    double correlationCoefficient = networkTask.CorrelationCoefficient;

                    if (Settings.IncludeCorrelationInSRA &&
                        correlationGroup != null &&
                        correlationCoefficient != 0)
                    {
                        // Example: coefficient 0.8 and group value 1.0 give 0.8 before any
                        // independent part; a negative coefficient moves the task opposite to the
                        // rest of the group.
                        double correlatedStandardNormal = correlationCoefficient * correlationGroup.StandardNormalValue;

                        if (networkTask.IndependentCorrelationWeight != 0)
                        {
                            correlatedStandardNormal += networkTask.IndependentCorrelationWeight * SRA_Algorithms.NextStandardNormal(random);
                        }

                        // The standard normal CDF turns the combined value into a probability,
                        // about 0.79 for 0.8, and GetDurationAtProbability picks the duration for
                        // that probability under the task's distribution mode.
                        double probabilityOfOccurance = SRA_Algorithms.StandardNormalCDF(correlatedStandardNormal);
                        networkTask.CurrentRemainingDuration = networkTask.DurationUncertaintyDetails.GetDurationAtProbability(networkTask.DistributionMode, probabilityOfOccurance);
                    }
                    else
                    {
                        // Uncorrelated case draws straight from the shared generator.
                        networkTask.CurrentRemainingDuration = networkTask.DurationUncertaintyDetails.GetRandomDuration(networkTask.DistributionMode, random);
                    }
                }
            }
        }

        /// <summary>
        /// Decides whether the R/O on this task occurs in iteration i. Once a task with a given
        /// RO_ID has occurred this iteration, later tasks with that ID in topological order are
        /// skipped under MutuallyExclusive or turned on without a new draw under
        /// SimultaneousOccurance. Any other behaviour value lets each task decide on its own.
        /// </summary>
        private void ModelRiskOrOpportunityForSRA(Random random, int i, ScheduleRiskNetworkTask networkTask, HashSet<string> risksTurnedOn)
        {
            if (networkTask.GetIsRiskOrOpportunity(_assessmentRunning))
            {
                if (risksTurnedOn.Contains(networkTask.RiskOrOpportunityDetails.RO_ID))
                {
                    if (Settings.CommonRO_Behavior == CommonRiskOrOpportunityBehavior.MutuallyExclusive)
                    {
                        return;
                    }
                    else if (Settings.CommonRO_Behavior == CommonRiskOrOpportunityBehavior.SimultaneousOccurance)
                    {
                        TurnRiskOrOppOnForSRA(networkTask, random);
                        return;
                    }
                }

                var turnedOn = false;

                if (Settings.RO_OccuranceMode == RiskOrOpportunityOccuranceMode.RandomEachIteration)
                {
                    // Example: probability 0.3 turns the R/O on whenever NextDouble falls below
                    // 0.3, which over many iterations is about 30% of them.
                    turnedOn = random.NextDouble() < networkTask.RiskOrOpportunityDetails.ProbabilityOfOccurance;
                    if (turnedOn)
                    {
                        TurnRiskOrOppOnForSRA(networkTask, random);
                    }
                }
                else if (Settings.RO_OccuranceMode == RiskOrOpportunityOccuranceMode.ExactPercentageOverall)
                {
                    // Looks up i in the iteration set fixed before the loop, so no random draw is
                    // spent here.
                    turnedOn = networkTask.RiskOrOpportunityDetails.IterationsToTurnOn.Contains(i);
                    if (turnedOn)
                    {
                        TurnRiskOrOppOnForSRA(networkTask, random);
                    }
                }

                if (turnedOn)
                {
                    // Only occurrences are recorded; an R/O that stays off leaves its ID free for
                    // the next task sharing it.
                    risksTurnedOn.Add(networkTask.RiskOrOpportunityDetails.RO_ID);
                }
            }
        }

        /// <summary>
        /// Sets the duration an occurring R/O gives its task for this iteration and counts the
        /// occurrence. A zero-duration task whose R/O uses duration uncertainty gets a random draw
        /// from the R/O's own range; any other R/O gets its fixed impact duration.
        /// </summary>
        private void TurnRiskOrOppOnForSRA(ScheduleRiskNetworkTask networkTask, Random random)
        {
            if (networkTask.RiskOrOpportunityDetails.UsesDurationUncertainty && networkTask.OriginalRemainingDuration == 0)
            {
                int duration = networkTask.RiskOrOpportunityDetails.GetRandomDuration(networkTask.DistributionMode, random);
                networkTask.CurrentRemainingDuration = duration;
            }
            else
            {
                networkTask.CurrentRemainingDuration = networkTask.RiskOrOpportunityDetails.ImpactDuration;
            }

            // The counter accumulates across all iterations of the run.
            networkTask.RiskOrOpportunityDetails.NumberOfTimesTurnedOn++;
        }

        /// <summary>
        /// Returns the earliest start that one predecessor link allows its successor, from the
        /// predecessor's current dates, the link lag and the successor's calendar. FF and SF links
        /// give a finish, which is turned into a start by subtracting the successor's
        /// CurrentTotalDuration. Any other link type falls back to the project start, so it never
        /// pushes the task later.
        /// </summary>
        private DateTime GetRelationshipDrivenStart (ScheduleRiskNetworkDependency dep)
        {
            var fromTask = dep.From;
            var toTask = dep.To;

            DateTime relationshipStart;
            if (dep.LinkType == MSP.PjTaskLinkType.pjFinishToStart)
            {
                relationshipStart = MSPU.MSPDependencyUtilities.GetDepEarliestDate(fromTask.CurrentFinish, dep.Lag, toTask.TaskCalendar, _prjApp, dep.LagIsElapsed);

                // For finish-to-start links into a non-milestone, a date at the end of a working
                // period is moved to the start of the next one.
                if (!dep.To.IsMilestone)
                {
                    DateTime oneDayLaterStart = _prjApp.DateAdd(relationshipStart, 1, toTask.TaskCalendar);

                    // Adding one working minute lands one clock minute later only inside working
                    // time. Example on an 8:00 to 17:00 calendar: from 17:00, DateAdd gives 8:01
                    // next day, which differs from 17:01, so subtracting one working minute yields
                    // 8:00 next day. A milestone keeps the 17:00 date.
                    if (relationshipStart.AddMinutes(1) != oneDayLaterStart)
                    {
                        relationshipStart = _prjApp.DateSubtract(oneDayLaterStart, 1, toTask.TaskCalendar);
                    }
                }
            }
            else if (dep.LinkType == MSP.PjTaskLinkType.pjStartToStart)
            {
                relationshipStart = MSPU.MSPDependencyUtilities.GetDepEarliestDate(fromTask.CurrentStart, dep.Lag, toTask.TaskCalendar, _prjApp, dep.LagIsElapsed);
            }
            else if (dep.LinkType == MSP.PjTaskLinkType.pjFinishToFinish)
            {
                DateTime newFinish = MSPU.MSPDependencyUtilities.GetDepEarliestDate(fromTask.CurrentFinish, dep.Lag, toTask.TaskCalendar, _prjApp, dep.LagIsElapsed);

                relationshipStart = _prjApp.DateSubtract(newFinish, toTask.CurrentTotalDuration, toTask.TaskCalendar);
            }
            else if (dep.LinkType == MSP.PjTaskLinkType.pjStartToFinish)
            {
                DateTime newStart = MSPU.MSPDependencyUtilities.GetDepEarliestDate(fromTask.CurrentStart, dep.Lag, toTask.TaskCalendar, _prjApp, dep.LagIsElapsed);
                relationshipStart = _prjApp.DateSubtract(newStart, toTask.CurrentTotalDuration, toTask.TaskCalendar);
            }
            else
            {
                relationshipStart = _projectStartDate;
            }

            return relationshipStart;
        }

        /// <summary>
        /// Adjusts a link-driven start for the task's date constraint. SNET and MSO offer the
        /// constraint date; FNET and MFO offer the constraint date minus the task's current
        /// duration. Either offer is used only when it is later than the candidate, and any other
        /// constraint type, or no constraint date, leaves the candidate unchanged.
        /// </summary>
        private DateTime ApplyStartConstraint(ScheduleRiskNetworkTask networkTask, DateTime candidateStart)
        {
            DateTime constrainedStart = candidateStart;

            if (!networkTask.ConstraintDate.HasValue)
            {
                return candidateStart;
            }

            if (networkTask.ConstraintType == MSP.PjConstraint.pjSNET ||
                 networkTask.ConstraintType == MSP.PjConstraint.pjMSO)
            {
                if (networkTask.ConstraintDate.Value > candidateStart)
                {
                    constrainedStart = networkTask.ConstraintDate.Value;
                    // Move a constraint date that falls in non-working time to the next working time
                    if (!networkTask.TaskCalendar.Period(constrainedStart, Type.Missing).Working)
                    {
                        // Example: a Saturday constraint date becomes Monday 8:01 after DateAdd
                        // and Monday 8:00 after DateSubtract on an 8:00 weekday calendar.
                        constrainedStart = _prjApp.DateAdd(constrainedStart, 1, networkTask.TaskCalendar);
                        constrainedStart = _prjApp.DateSubtract(constrainedStart, 1, networkTask.TaskCalendar);
                    }
                }
            }

            if (networkTask.ConstraintType == MSP.PjConstraint.pjFNET ||
                 networkTask.ConstraintType == MSP.PjConstraint.pjMFO)
            {
                // The start that would finish exactly on the constraint date with the current
                // duration; a longer sampled duration gives an earlier start, which the comparison
                // below drops when the links already start later.
                constrainedStart = _prjApp.DateSubtract(networkTask.ConstraintDate.Value, networkTask.CurrentTotalDuration, networkTask.TaskCalendar);
            }

            //Return the constrained start if it is after the candidate start
            if (constrainedStart > candidateStart)
            {
                return constrainedStart;
            }

            //Otherwise, return the dependency driven start
            return candidateStart;
        }

        /// <summary>
        /// Selects key events through the project's view: it shows all tasks, auto-filters to those
        /// flagged Yes in the key event field with percent complete below 100, hides summary tasks
        /// and selects what remains. These steps leave the user's view and filters changed. Each
        /// selected unfinished task becomes a KeyEventActivity and has its predecessors pulled in.
        /// Throws when nothing is selected or when the selection exceeds MaxNumberOfTasksAllowed.
        /// </summary>
        private ScheduleRiskNetwork BuildSRANetwork()
        {
            ScheduleRiskNetwork scheduleRiskNetwork = new ScheduleRiskNetwork();

            CheckCurrentView();

            _prj.ShowAll(false);

            string keyEventFlagFieldName = _prjApp.FieldConstantToFieldName(Settings.KeyEventFlagField);
            string completionFieldName = _prjApp.FieldConstantToFieldName(MSP.PjField.pjTaskPercentComplete);

            _prjApp.SetAutoFilter(keyEventFlagFieldName, MSP.PjAutoFilterType.pjAutoFilterFlagYes, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
            _prjApp.SetAutoFilter(completionFieldName, MSP.PjAutoFilterType.pjAutoFilterCustom, "is less than", "100", Type.Missing, Type.Missing, Type.Missing);

            _prjApp.SummaryTasksShow(false);

            _prjApp.SelectAll();

            if (!_prjApp.ActiveSelectionHasTasks())
            {
                throw new RiskAnalysisNetworkException("No incomplete key events have been flagged \"Yes\" in " + _prjApp.FieldConstantToFieldName(Settings.KeyEventFlagField) + ".\n\nPlease flag at least one incomplete activity before running this analysis");
            }

            // The limit counts filtered key events only; predecessors added later do not count
            // toward it.
            if (_prjApp.ActiveSelection.Tasks.Count > MaxNumberOfTasksAllowed)
            {
                throw new RiskAnalysisNetworkException("More than " + MaxNumberOfTasksAllowed + " tasks are flagged as Key Events in " + _prjApp.FieldConstantToFieldName(Settings.KeyEventFlagField) + ".\n\nThis tool supports a maximum of " + MaxNumberOfTasksAllowed + " Key Events per analysis.\n\nPlease remove the Key Event flag from tasks that are not actual Key Events. Tasks with best-case durations, worst-case durations, risks, or opportunities are included automatically and do not need to be flagged.");
            }

            _pk.Value = 0;
            _pk.SetMessage("Analyzing Schedule Logic...");
            _pk.Max = _prjApp.ActiveSelection.Tasks.Count;

            foreach (MSP.Task task in _prjApp.ActiveSelection.Tasks)
            {
                // The filter already drops 100% complete tasks; this check also skips any selected
                // task that has an actual finish.
                if (!task.HasActualFinish())
                {
                    var activity = new KeyEventActivity(task, _mph.GetTaskUID(task));
                    scheduleRiskNetwork.KeyEvents.Add(activity.UniqueID, activity);
                    
                    // A key event already pulled in as a predecessor of an earlier key event is in
                    // NetworkTasks and is not walked again.
                    AddKeyEventPreceedingTasksToNetwork(activity, scheduleRiskNetwork.NetworkTasks);

                    _pk.IncrementProgressValue(1, "");
                }
            }

            return scheduleRiskNetwork;
        }

        /// <summary>
        /// Switches to a normal task view when another view is active, before the filters and
        /// selection are applied.
        /// </summary>
        private void CheckCurrentView()
        {
            if (!_prj.IsActiveViewANormalTaskView())
            {
                _prj.ApplyFirstNormalTaskView();
            }
        }

        /// <summary>
        /// Upper bound on flagged key events per analysis, checked in BuildSRANetwork.
        /// </summary>
        private const int MaxNumberOfTasksAllowed = 20;

        /// <summary>
        /// Reads a task's R/O fields and attaches them only when RO_IDField is non-blank and
        /// RiskOrOpportunityInfo.IsValid accepts them for the running assessment. Probability is
        /// read only for SRA: unparsable text becomes 0 and values above 1 are capped at 1. The
        /// R/O's best and worst durations come from the same fields as plain duration uncertainty.
        /// </summary>
        private void SetRiskOrOpportunityDetails(ScheduleRiskNetworkTask networkTask)
        {
            var RO_ID = networkTask.MSPTask.GetField(Settings.RO_IDField);
            if (string.IsNullOrWhiteSpace(RO_ID))
            {
                return;
            }

            // A blank impact field gives 0 minutes.
            int impactDuration = GetDurationFromString(networkTask.MSPTask, Settings.RO_ImpactDurationField);

            var roInfo = new RiskOrOpportunityInfo{RO_ID = RO_ID, ImpactDuration = impactDuration};

            if (_assessmentRunning == RiskAssessmentType.SRA)
            {
                double probability;
                if (!double.TryParse(networkTask.MSPTask.GetField(Settings.RO_ProbabilityField), out probability))
                {
                    probability = 0;
                }

                if (probability > 1)
                {
                    probability = 1;
                }

                roInfo.ProbabilityOfOccurance = probability;
            }

            
            if (!roInfo.IsValid(_assessmentRunning))
            {
                return;
            }

            networkTask.RiskOrOpportunityDetails = roInfo;           

            networkTask.RiskOrOpportunityDetails.BestCaseDuration = GetDurationFromString(networkTask.MSPTask, Settings.BestCaseDurationField);
            networkTask.RiskOrOpportunityDetails.WorstCaseDuration = GetDurationFromString(networkTask.MSPTask, Settings.WorstCaseDurationField);
        }

        /// <summary>
        /// A blank field gives 0, which the callers treat as not set; any other text is converted
        /// to minutes with the analysed project passed in.
        /// </summary>
        private int GetDurationFromString(MSP.Task t, MSP.PjField durField)
        {
            var strField = t.GetField(durField);
            if (string.IsNullOrWhiteSpace(strField))
            {
                return 0;
            }

            return MSPDurationUtilities.ConvertDurationStringToDurationMinutes(strField, _prj);
        }

        /// <summary>
        /// Attaches best and worst durations, plus most-likely for SRA, when all needed fields are
        /// set and ordered. A zero best or worst case, or a zero most-likely in SRA, leaves the
        /// task without uncertainty, while out-of-order values throw. Example: best 5d, most likely
        /// 7d, worst 12d passes; best 12d with worst 5d throws.
        /// </summary>
        private void SetDurationUncertainty(ScheduleRiskNetworkTask networkTask)
        {
            int bestCase = GetDurationFromString(networkTask.MSPTask, Settings.BestCaseDurationField);
            if (bestCase == 0)
            {
                return;
            }

            int worstCase = GetDurationFromString(networkTask.MSPTask, Settings.WorstCaseDurationField);
            if (worstCase == 0)
            {
                return;
            }

            if (bestCase > worstCase)
            {
                throw new RiskAnalysisNetworkException("Some of the activities in the schedule have invalid duration uncertainty estimates set. Best-Case duration must be a smaller value than Worst-Case. Please double check your duration estimates and try agaim");
            }
            
            var durationUncertaintyInfo = new DurationUncertaintyInfo { BestCaseDuration = bestCase, WorstCaseDuration = worstCase };

            if (_assessmentRunning == RiskAssessmentType.SRA)
            {
                int mostLikely = GetDurationFromString(networkTask.MSPTask, Settings.MostLikelyDurationField);
                if (mostLikely == 0)
                {
                    return;
                }

                if (mostLikely < bestCase || mostLikely > worstCase)
                {
                    throw new RiskAnalysisNetworkException("Activity '" + networkTask.MSPTask.Name + "' has invalid duration uncertainty estimates. Require Best-Case <= Most-Likely <= Worst-Case duration.");
                }

                durationUncertaintyInfo.MostLikelyDuration = mostLikely;

                // The distribution mode is only needed for sampling, so it is read only in SRA.
                networkTask.DistributionMode = GetDistributionModel(networkTask.MSPTask);
            }

            // IsValid makes the final decision; if it rejects the info the task keeps no
            // uncertainty details.
            if (durationUncertaintyInfo.IsValid(_assessmentRunning))
            {
                networkTask.DurationUncertaintyDetails = durationUncertaintyInfo;
            }
        }

        /// <summary>
        /// Reverse lookup in TaskDistributionModeMap: the first mode whose mapped text equals the
        /// field value exactly, case included, is returned. Blank or unmatched text falls back to
        /// DefaultDurationDistributionMode.
        /// </summary>
        private DistributionModeType GetDistributionModel(MSP.Task t)
        {
            string modeFieldValue = t.GetField(Settings.DistributionModeField);
            if (!string.IsNullOrWhiteSpace(modeFieldValue))
            {
                foreach (var mode in Settings.TaskDistributionModeMap)
                {
                    if (mode.Value == modeFieldValue)
                    {
                        return mode.Key;
                    }
                }
            }
            
            return Settings.DefaultDurationDistributionMode;
        }

        /// <summary>
        /// Reads every detail that can change a task's simulated duration, in the order
        /// uncertainty, R/O, correlation.
        /// </summary>
        private void SetSimulationAlteringDetails(ScheduleRiskNetworkTask nt)
        {
            SetDurationUncertainty(nt);
            // && binds tighter than ||, so R/O details are read for every sensitivity run but for
            // SRA only when risks and opportunities are included.
            if (_assessmentRunning == RiskAssessmentType.SRA && Settings.IncludeRisksAndOpportunitiesInAnalyses ||
                _assessmentRunning == RiskAssessmentType.Sensitivity)
            {
                SetRiskOrOpportunityDetails(nt);
            }

            if (_assessmentRunning == RiskAssessmentType.SRA && Settings.IncludeCorrelationInSRA)
            {
                SetCorrelationDetails(nt);
            }
        }

        /// <summary>
        /// A blank code leaves the task uncorrelated. A blank coefficient is kept as 0, which
        /// EstablishCorrelatedGroupsForSRA treats as no correlation; non-numeric, NaN, infinite or
        /// out-of-range values throw. Example: '0.6' is stored, '1.5' throws.
        /// </summary>
        private void SetCorrelationDetails(ScheduleRiskNetworkTask nt)
        {
            string correlationCode = nt.MSPTask.GetField(Settings.CorrelationCodeField);
            if (string.IsNullOrWhiteSpace(correlationCode))
            {
                return;
            }

            string correlationCoefficientField = nt.MSPTask.GetField(Settings.CorrelationCoefficientField);
            double correlationCoefficient = 0;

            if (!string.IsNullOrWhiteSpace(correlationCoefficientField))
            {
                if (!double.TryParse(correlationCoefficientField, out correlationCoefficient) ||
                    double.IsNaN(correlationCoefficient) ||
                    double.IsInfinity(correlationCoefficient) ||
                    correlationCoefficient < -1 ||
                    correlationCoefficient > 1)
                {
                    throw new RiskAnalysisNetworkException("Activity '" + nt.MSPTask.Name + "' has an invalid correlation coefficient. Enter a finite number between -1 and 1.");
                }
            }

            nt.CorrelationCode = correlationCode;
            nt.CorrelationCoefficient = correlationCoefficient;
        }

        /// <summary>
        /// Adds a key event's network task, reads its simulation details, then walks its
        /// predecessors. Adding it before recursing means any later path that reaches it links to
        /// this node instead of creating a second one.
        /// </summary>
        private void AddKeyEventPreceedingTasksToNetwork(KeyEventActivity ke,
                                                         Dictionary<int, ScheduleRiskNetworkTask> networkTasks)
        {
            if (networkTasks.ContainsKey(ke.UniqueID))
            {
                return;
            }
            
            var networkTask = new ScheduleRiskNetworkTask(ke, _prjApp);

            SetSimulationAlteringDetails(networkTask);

            networkTasks.Add(ke.UniqueID, networkTask);

            GetSimpleAllDependencyBackwardsPathRecursive(networkTask, networkTasks);
        }

        //Traverses all incomplete predecessors backwards from a task, inferring dependencies through inactive tasks
        private void GetSimpleAllDependencyBackwardsPathRecursive(ScheduleRiskNetworkTask currentNetworkTask,
                                                                  Dictionary<int, ScheduleRiskNetworkTask> networkTasks)
        {
            // Task.TaskDependencies lists links in both directions, so for links where this task
            // is the predecessor From is the task itself and the UID check below skips them. Each
            // remaining link becomes one or more network dependencies: an active predecessor
            // directly, an inactive one through the active tasks that feed it.
            foreach (MSP.TaskDependency dep in currentNetworkTask.MSPTask.TaskDependencies)
            {
                MSP.Task preceedingTask = dep.From;

                if (preceedingTask.ExternalTask)
                {
                    preceedingTask = _mph.GetExternalDependencySourceTask(dep, true);
                }

                int preceedingTaskUID = _mph.GetTaskUID(preceedingTask);

                // Completed predecessors end the walk on that branch, so their own predecessors
                // never enter the network.
                if (preceedingTaskUID == currentNetworkTask.UniqueID || preceedingTask.HasActualFinish())//Within-task dependencies can exist in MSP
                {
                    continue;
                }

                // Keyed by source UID, so when several inferred paths reach the same active task
                // only the first is kept.
                var preceedingDependencies = new Dictionary<int, MSP.TaskDependency>();
                if (preceedingTask.IsActive())
                {
                    preceedingDependencies.Add(preceedingTaskUID, dep);
                }
                else
                {
                    ActiveInactiveDependency activeInactiveDep = ActiveInactiveDependency.Create(currentNetworkTask.MSPTask,
                                                                                                 currentNetworkTask.UniqueID,
                                                                                                 preceedingTask,
                                                                                                 preceedingTaskUID,
                                                                                                 dep);

                    var inferedDependencies = GetInferedDependencies(activeInactiveDep, currentNetworkTask);

                    foreach (var inferedDep in inferedDependencies)
                    {
                        if (!preceedingDependencies.ContainsKey(inferedDep.FromUid))
                        {
                            preceedingDependencies.Add(inferedDep.FromUid, inferedDep);
                        }
                    }
                }

                foreach (var preceedingDependency in preceedingDependencies)
                {
                    preceedingTaskUID = preceedingDependency.Key;

                    ScheduleRiskNetworkTask networkTask;
                    // Unseen predecessor: create it, link it and recurse into its predecessors; it
                    // is added to networkTasks before the recursive call so later paths reuse it.
                    if (!networkTasks.TryGetValue(preceedingTaskUID, out networkTask))
                    {
                        var newNetworkTask = new ScheduleRiskNetworkTask(preceedingDependency.Value.From, preceedingTaskUID, _prjApp);

                        SetSimulationAlteringDetails(newNetworkTask);

                        var newDependency = new ScheduleRiskNetworkDependency(newNetworkTask, currentNetworkTask, preceedingDependency.Value);

                        // A freshly created task has no forward links yet, so no duplicate check
                        // is needed here.
                        newNetworkTask.ForwardDependencies.Add(currentNetworkTask.UniqueID, newDependency);

                        if (!currentNetworkTask.BackwardDependencies.ContainsKey(preceedingTaskUID))
                        {
                            currentNetworkTask.BackwardDependencies.Add(preceedingTaskUID, newDependency);
                        }

                        networkTasks.Add(preceedingTaskUID, newNetworkTask);

                        GetSimpleAllDependencyBackwardsPathRecursive(newNetworkTask, networkTasks);
                    }
                    else
                    {
                        // Known predecessor: only the missing link in each direction is added and
                        // there is no recursion, since its predecessors were or are being walked
                        // from when it was first added.
                        var newDependency = new ScheduleRiskNetworkDependency(networkTask, currentNetworkTask, preceedingDependency.Value);

                        if (!networkTask.ForwardDependencies.ContainsKey(currentNetworkTask.UniqueID))
                        {
                            networkTask.ForwardDependencies.Add(currentNetworkTask.UniqueID, newDependency);
                        }

                        if (!currentNetworkTask.BackwardDependencies.ContainsKey(preceedingTaskUID))
                        {
                            currentNetworkTask.BackwardDependencies.Add(preceedingTaskUID, newDependency);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Turns chains through an inactive predecessor into direct links to toNetworkTask. Each
        /// active task that reaches the inactive predecessor through inactive tasks yields one
        /// inferred link, carrying the type, lag and lag unit of that active task's own link into
        /// the chain. A null input gives an empty list.
        /// </summary>
        private List<InferedTaskDependency> GetInferedDependencies(ActiveInactiveDependency activeInactiveDep,
                                                                   ScheduleRiskNetworkTask toNetworkTask)
        {
            if (activeInactiveDep == null)
            {
                return new List<InferedTaskDependency>();
            }

            var activeDependencies = new List<ActiveInactiveDependency>();
            
            var inactivePathTask = new InactivePathTask {InactiveTask = activeInactiveDep.InactiveTask, UniqueID = activeInactiveDep.InactiveTaskUniqueID};
            GetInactiveTaskActiveDependenciesRecursive(inactivePathTask, activeDependencies);
            
            List<InferedTaskDependency> infDeps = new List<InferedTaskDependency>();

            foreach (var actDep in activeDependencies)
            {
                var fromTask = actDep.ActiveTask;
                var fromTaskUID = actDep.ActiveTaskUniqueID;
                var depType = actDep.Type;
                var lagMinutes = actDep.LagMinutes;
                var lagTimeUnit = actDep.LagType;

                InferedTaskDependency infTaskDep = InferedTaskDependency.Create(fromTask,
                                                                                fromTaskUID,
                                                                                toNetworkTask.MSPTask,
                                                                                toNetworkTask.UniqueID,
                                                                                depType,
                                                                                lagMinutes,
                                                                                lagTimeUnit);

                infDeps.Add(infTaskDep);
            }

            return infDeps;
        }

        /// <summary>
        /// Collects, for an inactive task, every link from an active predecessor, following chains
        /// of inactive predecessors backwards. Only links ending at the current inactive task
        /// count, which drops the successor links that TaskDependencies also lists. Example: A
        /// (active) to B (inactive) to C (inactive) to the target gives one entry, A to B.
        /// </summary>
        private void GetInactiveTaskActiveDependenciesRecursive(InactivePathTask inactivePathTask, List<ActiveInactiveDependency> activeDependencies)
        {
            //Validate arguments
            if (inactivePathTask == null)
            {
                return;
            }

            if (inactivePathTask.InactiveTask == null)
            {
                return;
            }

            //For each dependency relationship ending at the specified (in)active task
            foreach (MSP.TaskDependency dep in (inactivePathTask.InactiveTask.TaskDependencies).ToArray())
            {
                MSP.Task toTask = dep.To;
                MSP.Task fromTask = dep.From;

                if (fromTask.ExternalTask)
                {
                    // External predecessors are resolved to their source task before the active
                    // check.
                    fromTask = _mph.GetExternalDependencySourceTask(dep, true);
                }

                //if the relationship ends in the current task
                if (_mph.GetTaskUID(toTask) == inactivePathTask.UniqueID)
                {
                    //Check if the relationship starts in an active task
                    if (fromTask.IsActive())
                    {
                        //If so, we add the dependency relationship to the list of dependencies to the specified inactive task
                        ActiveInactiveDependency effectivePred = ActiveInactiveDependency.Create(fromTask,
                                                                                                 _mph.GetTaskUID(fromTask),
                                                                                                 inactivePathTask.InactiveTask,
                                                                                                 inactivePathTask.UniqueID,
                                                                                                 dep);

                        activeDependencies.Add(effectivePred);
                    }
                    else
                    {
                        InactivePathTask inactiveTask = InactivePathTask.FromTask(fromTask,
                                                                                  _mph);

                        GetInactiveTaskActiveDependenciesRecursive(inactiveTask,
                                                                   activeDependencies);
                    }
                }
            }
        }

        #region IDisposable Support

        /// <summary>
        /// Disposes the settings and drops the COM references; the run methods cannot be used
        /// afterwards because _prjApp is null.
        /// </summary>
        public void Dispose()
        {
            Settings.Dispose();

            _prj = null;
            _prjApp = null;
        }

        #endregion
    }
}
