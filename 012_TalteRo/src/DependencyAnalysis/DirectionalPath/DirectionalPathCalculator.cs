/*
 * Works out, for one Microsoft Project task, the chain of tasks that drive it (predecessors), the
 * tasks it drives (successors), or both, measuring driving slack in working minutes.
 * GetDirectionalPath seeds each requested direction with the focus task and then takes one of two
 * routes. The first walks only dependencies within a driving slack tolerance, optionally followed
 * by near paths at higher slack. The second walks every dependency and then computes cumulative
 * slack in a second pass. Helpers read per-call state from fields (settings, current direction,
 * current slack limit), so each walk must set them before recursing. Links to inactive tasks are
 * replaced by inferred links to the active tasks beyond them, and each path's tasks finally get a
 * trace log label.
 */
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;
using System.Linq;
using MSP = Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public partial class DirectionalPathCalculator
    {
        /// <summary>
        /// Stored by each call to GetDirectionalPath and read by nearly every helper, so one
        /// instance computes one path at a time.
        /// </summary>
        private DirectionalPathSettings _settings;
        /// <summary>
        /// Direction of the walk in progress. Helpers use it to pick which end of a dependency is
        /// the path side and which is the dependency side, so it is set before each direction's
        /// recursion and near-path search.
        /// </summary>
        private MSPDependencyDirection _tempDepDir;
        /// <summary>
        /// Slack tolerance in days; GetDrivingSlackToleranceMinutes multiplies it by minutes per
        /// day. It is reset from settings for each direction. The near-path search then moves it:
        /// to a branch's own slack in NextClosestPath mode, or up by NearPathSlackAdder per near
        /// path in range mode.
        /// </summary>
        private double _drivingSlackUpperLimit;

        /// <summary>
        /// Stores the helper used for task unique IDs and for resolving the two tasks of each
        /// dependency.
        /// </summary>
        public DirectionalPathCalculator(IMSPIntegratedProjectHelper mph)
        {
            _mph = mph;
        }

        #region Getting Paths

        /// <summary>
        /// Returns null for a null focus task; settings are stored first either way. Each requested
        /// direction's primary path starts with the focus task at slack 0, and all other slack
        /// values are measured from it.
        /// </summary>
        public MultiDirectionalPath GetDirectionalPath(MSP.Task focusPoint, DirectionalPathSettings settings)
        {
            _settings = settings;
            if (focusPoint == null)
                return null;

            var pfp = new PathFocusPoint()
            {
                PointTask = focusPoint,
                UniqueID = _mph.GetTaskUID(focusPoint)
            };

            if (pfp == null)
                return null;

            var dp = new MultiDirectionalPath(pfp);
            // Keyed by task unique ID and passed to the walks of both directions. It lets a task
            // reached twice be kept as one object.
            var dptsAlreadyEvaluated = new Dictionary<int, DirectionalPathTask>();
            // The focus task must be PathTasks[0] of each requested primary path, because both
            // walk styles start from that index.
            if (_settings.PathDirection == DirectionalPathDirection.Predecessors || _settings.PathDirection == DirectionalPathDirection.Both)
                InitializeFocusTask(dp.FocusPoint, dp.BackwardPath.PrimaryPath);
            if (_settings.PathDirection == DirectionalPathDirection.Successors || _settings.PathDirection == DirectionalPathDirection.Both)
                InitializeFocusTask(dp.FocusPoint, dp.ForwardPath.PrimaryPath);

            // If the range matches neither value, no walk is made and each requested primary path
            // holds only the focus task.
            if (settings.DependencyRange == PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue)
                GetDrivingSlackRangePath(dp, dptsAlreadyEvaluated);

            if (settings.DependencyRange == PathDependencyRange.AllDependencies)
                GetAllDependenciesPath(dp, dptsAlreadyEvaluated);

            // Called for both directions even when only one was requested; SetTraceLogValues
            // returns at once for a path with no tasks.
            SetTraceLogForDirectionalPath(dp.ForwardPath);
            SetTraceLogForDirectionalPath(dp.BackwardPath);

            return dp;
        }

        #region All Dependencies Path

        /// <summary>
        /// Builds the whole dependency graph in each requested direction without any slack filter,
        /// and only then computes cumulative slack from the focus task. This order is needed
        /// because slack values are set along the finished links.
        /// </summary>
        private void GetAllDependenciesPath(MultiDirectionalPath dp, Dictionary<int, DirectionalPathTask> dptsAlreadyEvaluated)
        {
            //Backward Path
            if (_settings.PathDirection == DirectionalPathDirection.Predecessors || _settings.PathDirection == DirectionalPathDirection.Both)
            {
                // Set before the recursion because GetDirectionalPathDependencies and the
                // recursion read it to orient every dependency.
                _tempDepDir = MSPDependencyDirection.Predecessor;
                GetAllDependencyPathTaskRecursive(dp.BackwardPath.PrimaryPath.PathTasks[0], dp.BackwardPath.PrimaryPath, dptsAlreadyEvaluated);
            }

            //Forward Path
            if (_settings.PathDirection == DirectionalPathDirection.Successors || _settings.PathDirection == DirectionalPathDirection.Both)
            {
                _tempDepDir = MSPDependencyDirection.Successor;
                GetAllDependencyPathTaskRecursive(dp.ForwardPath.PrimaryPath.PathTasks[0], dp.ForwardPath.PrimaryPath, dptsAlreadyEvaluated);
            }

            // Runs for both paths regardless of direction; an unrequested path is empty and
            // CalculateAllDepedenciesPathDrivingSlack returns early.
            CalculateAllDepedenciesPathDrivingSlack(dp.BackwardPath.PrimaryPath);
            CalculateAllDepedenciesPathDrivingSlack(dp.ForwardPath.PrimaryPath);
        }

        #endregion

        #region Driving Slack Range Path

        /// <summary>
        /// Builds each requested direction in turn, predecessors first, each with its own primary
        /// path and optional near paths.
        /// </summary>
        private void GetDrivingSlackRangePath(MultiDirectionalPath dp, Dictionary<int, DirectionalPathTask> dptsAlreadyEvaluated)
        {
            if (_settings.PathDirection == DirectionalPathDirection.Predecessors || _settings.PathDirection == DirectionalPathDirection.Both)
                GetDirectionalPaths(dp, MSPDependencyDirection.Predecessor, dptsAlreadyEvaluated);

            if (_settings.PathDirection == DirectionalPathDirection.Successors || _settings.PathDirection == DirectionalPathDirection.Both)
                GetDirectionalPaths(dp, MSPDependencyDirection.Successor, dptsAlreadyEvaluated);
        }

        /// <summary>
        /// Sets direction and tolerance, walks the primary path from the focus task, then adds near
        /// paths. The tolerance is reset here because a previous direction's near-path search may
        /// have changed it.
        /// </summary>
        private void GetDirectionalPaths(MultiDirectionalPath dp, MSPDependencyDirection direction,
            Dictionary<int, DirectionalPathTask> dptsAlreadyEvaluated)
        {
            _tempDepDir = direction;
            PrimaryPath pp;
            if (_tempDepDir == MSPDependencyDirection.Predecessor)
                pp = dp.BackwardPath.PrimaryPath;
            else
                pp = dp.ForwardPath.PrimaryPath;

            _drivingSlackUpperLimit = _settings.DrivingSlackToleranceValue;
            GetDrivingSlackPathTasksRecursive(pp.PathTasks[0], pp, dptsAlreadyEvaluated);
            // Must run after the primary walk, since near paths branch off tasks already placed on
            // the direction path.
            GetNearPaths(dp);
        }

        /// <summary>
        /// Adds up to NumberOfNearPathsToCalculate near paths to the current direction. Each one is
        /// searched from the tasks the direction path holds at that moment, and the loop ends early
        /// when no candidate dependency remains.
        /// </summary>
        private void GetNearPaths(MultiDirectionalPath dp)
        {
            if (!_settings.CalculateNearPaths)
                return;

            SingleDirectionPath sdp;
            string dirText;
            if (_tempDepDir == MSPDependencyDirection.Predecessor)
            {
                dirText = "Backward";
                sdp = dp.BackwardPath;
            }
            else
            {
                dirText = "Forward";
                sdp = dp.ForwardPath;
            }

            for (int i = 1; i <= _settings.NumberOfNearPathsToCalculate; i++)
            {
                NearSingleDirectionPath nsdp = GetNearDrivingSlackPath(sdp);
                if (nsdp == null)
                    break;

                nsdp.Number = i;
                // The primary path is path 01, so near path i is named i + 1 with two digits: i =
                // 1 gives "Backward Path 02" and i = 9 gives "Backward Path 10".
                if (i + 1 < 10)
                    nsdp.Name = $"{dirText} Path 0{i + 1}";
                else
                    nsdp.Name = $"{dirText} Path {i + 1}";

                sdp.NearPaths.Add(nsdp);
            }
        }

        #endregion

        #region Shared Path Methods

        /// <summary>
        /// Creates the starting task of a primary path with zero path slack and drag; every
        /// cumulative slack later adds onto this zero.
        /// </summary>
        private DirectionalPathTask InitializeFocusTask(PathFocusPoint pfp, PrimaryPath parent)
        {
            var pathTask = new DirectionalPathTask();
            pathTask.Parent = parent;
            pathTask.UniqueID = pfp.UniqueID;
            pathTask.PathDrivingSlack = 0;
            pathTask.DragMinutes = 0;
            pathTask.SetTaskProperties(pfp.PointTask);
            parent.PathTasks.Add(pathTask);
            return pathTask;
        }

        /// <summary>
        /// Depth-first walk that keeps only dependencies within tolerance. GetCriticalTaskInfo
        /// picks them, each new task is added to the path and the dictionary, and the walk
        /// continues from it. A task met again is updated and re-walked only when reached with
        /// strictly lower cumulative slack. For example, a task first reached at 480 and later at 0
        /// is set to 0, and its own dependencies are recomputed from that lower base.
        /// </summary>
        private void GetDrivingSlackPathTasksRecursive(DirectionalPathTask pathTask, IDependencyPath<DirectionalPathTask> parent,
            Dictionary<int, DirectionalPathTask> dptsAlreadyEvaluated)
        {
            if (pathTask == null)
                return;

            // Must come before the loop: it replaces DependencyTasks with the dependencies of this
            // task that pass the tolerance test.
            GetCriticalTaskInfo(pathTask);
            for (int i = 0; i < pathTask.DependencyTasks.Count; i++)
            {
                DirectionalPathTask dependencyTask = pathTask.DependencyTasks[i];
                // With the setting on, a finished task is neither added nor walked through, so
                // tasks reached only through it are left off the path.
                if (_settings.ExcludeCompletedTasks && dependencyTask.PathTask.HasActualFinish())
                    continue;

                if (dptsAlreadyEvaluated.ContainsKey(dependencyTask.UniqueID))
                {
                    DirectionalPathTask tempDpt = dptsAlreadyEvaluated[dependencyTask.UniqueID];
                    // Equal or higher slack adds nothing new, so the earlier result stands and no
                    // re-walk is done.
                    if (dependencyTask.PathDrivingSlack >= tempDpt.PathDrivingSlack)
                        continue;

                    tempDpt.PathDrivingSlack = dependencyTask.PathDrivingSlack;
                    // Switches to the stored object so the path keeps a single task object per
                    // unique ID, with the lowered slack.
                    dependencyTask = tempDpt;
                    GetDrivingSlackPathTasksRecursive(dependencyTask, parent, dptsAlreadyEvaluated);
                }
                else
                {
                    parent.PathTasks.Add(dependencyTask);
                    dptsAlreadyEvaluated.Add(dependencyTask.UniqueID, dependencyTask);
                    GetDrivingSlackPathTasksRecursive(dependencyTask, parent, dptsAlreadyEvaluated);
                }
            }
        }

        #endregion

        #region Critical Dependencies/Tasks

        /// <summary>
        /// Replaces the task's DependencyTasks with the next path tasks and appends the matching
        /// dependencies to its Dependencies list.
        /// </summary>
        private void GetCriticalTaskInfo(DirectionalPathTask dpt)
        {
            var drivingInfo = GetCriticalDependencies(dpt);
            dpt.DependencyTasks = drivingInfo.drivingTasks;
            drivingInfo.drivingDependencies.ForEach(dpd => { dpt.Dependencies.Add(dpd); });
        }

        /// <summary>
        /// For each dependency of the task, sorted by slack, computes cumulative path slack. It
        /// keeps the dependency when that slack fits the tolerance widened by leveling and
        /// constraint offsets, or when the dependency's own slack is zero or negative. Each kept
        /// dependency gets a new path task on its far end that carries the summed offsets forward.
        /// Returns an empty result for a null task.
        /// </summary>
        private DriversInfo GetCriticalDependencies(DirectionalPathTask dpt)
        {
            DriversInfo di = new DriversInfo();
            if (dpt == null)
                return di;

            int minDrivingSlack;
            var drivingDeps = GetDirectionalPathDependencies(dpt, out minDrivingSlack);
            int levelingOffset = 0;
            // Leveling offset is the working minutes, on the task's calendar, between early start
            // and scheduled start. For example, early start Monday 8:00 and scheduled start
            // Tuesday 8:00 on an 8-hour calendar give 480. That value is subtracted from each
            // dependency's leveling-ignored slack and later widens the tolerance.
            if (_settings.IgnoreLevelingDelay && dpt.PathTask.LevelingDelay > 0)
            {
                DateTime eStart = dpt.PathTask.EarlyStart;
                DateTime schedStart = dpt.PathTask.ScheduledStart;
                MSP.Calendar taskCal = dpt.PathTask.TaskCalendar();
                MSP.Application ap = dpt.PathTask.GetApplication();
                levelingOffset = ap.DateDifference(eStart, schedStart, taskCal);
                foreach (var dd in drivingDeps)
                {
                    dd.LevelingDelayDrivingSlackOffset = levelingOffset;
                    dd.LevelingDelayIgnoredDrivingSlack = dd.LevelingDelayIgnoredDrivingSlack - levelingOffset;
                }
            }

            // For tasks with a constraint other than As Soon/As Late As Possible, slacks are
            // rebased on the smallest one among this task's dependencies. With slacks 960 and 1440
            // and no leveling offset, ds becomes 0 and 480, and both offsets become 960. So the
            // closest dependency counts as driving and the offset widens the tolerance by 960.
            if (_settings.IgnoreConstraints)
            {
                MSP.PjConstraint constraintType = (MSP.PjConstraint)dpt.PathTask.ConstraintType;
                if (constraintType != MSP.PjConstraint.pjASAP && constraintType != MSP.PjConstraint.pjALAP)
                {
                    foreach (var dd in drivingDeps)
                    {
                        int ds = dd.DrivingSlack - minDrivingSlack + levelingOffset;
                        dd.ConstraintDrivingSlackOffset = dd.DrivingSlack - ds;
                        dd.ConstraintIgnoredDrivingSlack = ds;
                    }
                }
            }

            // Zero when the current upper limit is zero, so only dependencies with cumulative
            // slack at or below the offsets, or with non-positive own slack, pass.
            double drivingSlackInMinsToLookFor = GetDrivingSlackToleranceMinutes(dpt.PathTask);
            foreach (var dep in drivingDeps)
            {
                int pathDS = dpt.PathDrivingSlack + dep.DrivingSlack;
                double pathTotalOffsets = drivingSlackInMinsToLookFor + dep.LevelingDelayDrivingSlackOffset + dep.ConstraintDrivingSlackOffset +
                    dpt.ConstraintDrivingSlackOffset + dpt.LevelingDelayDrivingSlackOffset;
                // Worked case with tolerance 1 day at 480 minutes per day and no offsets: a task
                // at path slack 300 keeps a dependency of slack 120 (total 420 ≤ 480). It drops
                // one of slack 240 (total 540), unless that dependency's own slack were ≤ 0.
                if (pathDS <= pathTotalOffsets || dep.DrivingSlack <= 0)
                {
                    // Offsets accumulate along the path, so a task deeper in the chain gets the
                    // tolerance widened by every offset met on the way.
                    var nextDpt = new DirectionalPathTask()
                    {
                        PathDrivingSlack = pathDS,
                        ConstraintDrivingSlackOffset = dep.ConstraintDrivingSlackOffset + dpt.ConstraintDrivingSlackOffset,
                        LevelingDelayDrivingSlackOffset = dep.LevelingDelayDrivingSlackOffset + dpt.LevelingDelayDrivingSlackOffset,
                        Parent = dpt.Parent
                    };

                    nextDpt.ConstraintIgnoredPathDrivingSlack = nextDpt.PathDrivingSlack - nextDpt.ConstraintDrivingSlackOffset;
                    nextDpt.LevelingDelayIgnoredPathDrivingSlack = nextDpt.PathDrivingSlack - nextDpt.LevelingDelayDrivingSlackOffset;
                    // Fills in the far end of the dependency with the new path task, so the
                    // dependency links two path task objects.
                    if (_tempDepDir == MSPDependencyDirection.Predecessor)
                    {
                        nextDpt.UniqueID = _mph.GetTaskUID(dep.FromMSPTask);
                        nextDpt.PathTask = dep.FromMSPTask;
                        dep.From = nextDpt;
                    }
                    else
                    {
                        nextDpt.UniqueID = _mph.GetTaskUID(dep.ToMSPTask);
                        nextDpt.PathTask = dep.ToMSPTask;
                        dep.To = nextDpt;
                    }

                    nextDpt.SetTaskProperties();
                    // The parent path is flagged once any of its tasks reaches negative cumulative
                    // slack.
                    if (nextDpt.PathDrivingSlack < 0 && !nextDpt.Parent.HasNegativeDrivingSlack)
                        nextDpt.Parent.HasNegativeDrivingSlack = true;

                    di.drivingDependencies.Add(dep);
                    di.drivingTasks.Add(nextDpt);
                }
            }

            return di;
        }

        /// <summary>
        /// Converts the current upper limit from days to minutes using the task calendar's minutes
        /// per day; for example, 2 days × 480 = 960. If the calendar reports 0 minutes, the
        /// project's HoursPerDay × 60 is used instead.
        /// </summary>
        private double GetDrivingSlackToleranceMinutes(MSP.Task t)
        {
            double driveSlackToleranceMinutes = 0;
            if (_drivingSlackUpperLimit == 0)
                return driveSlackToleranceMinutes;

            var calendar = t.TaskCalendar();
            int minPerDay = calendar.MinutesPerDay(t);
            if (minPerDay == 0)
                minPerDay = (int)(t.ProjectObject().HoursPerDay * 60);

            driveSlackToleranceMinutes = _drivingSlackUpperLimit * minPerDay;
            return driveSlackToleranceMinutes;
        }
        #endregion

        #region Helper Methods
        /// <summary>
        /// Lists the task's dependencies in the current direction, each oriented From/To by that
        /// direction, with the path side set to dpt. Links to inactive tasks are replaced by
        /// inferred links to active tasks. The list is sorted by ascending DrivingSlack, and
        /// minDrivingSlack stays int.MaxValue when nothing is found.
        /// </summary>
        private List<DirectionalPathDependency> GetDirectionalPathDependencies(DirectionalPathTask dpt, out int minDrivingSlack)
        {
            var drivingDeps = new List<DirectionalPathDependency>();
            minDrivingSlack = int.MaxValue;
            // The collection can hold links in both directions; GetDependencyTasks splits each
            // link by direction, and ShouldSkipToNextDependency drops those whose path side is not
            // dpt.
            foreach (MSP.TaskDependency taskDep in dpt.PathTask.TaskDependencies.ToArray())
            {
                MSP.Task pathTask;
                MSP.Task dependencyTask;
                DependencyPathHelper.GetDependencyTasks(taskDep, _tempDepDir, _mph, out pathTask, out dependencyTask);

                if (ShouldSkipToNextDependency(pathTask, dependencyTask, dpt.UniqueID))
                    continue;

                List<DirectionalPathDependency> tempDeps = new List<DirectionalPathDependency>();
                // An active dependency task yields one dependency; an inactive one yields zero or
                // more inferred dependencies to the active tasks beyond it.
                if (dependencyTask.IsActive())
                {
                    DirectionalPathDependency drivingDep;
                    if (_tempDepDir == MSPDependencyDirection.Predecessor)
                        drivingDep = DirectionalPathDependency.Create(dependencyTask, pathTask, taskDep);
                    else
                        drivingDep = DirectionalPathDependency.Create(pathTask, dependencyTask, taskDep);
                    tempDeps.Add(drivingDep);
                }
                else
                {
                    var activeInactiveDep = ActiveInactiveDependency.Create(pathTask, dependencyTask, taskDep, _mph);
                    tempDeps = GetInferedDependencies(activeInactiveDep);
                }

                // Every dependency, inferred or direct, gets dpt as its path-side task and unique
                // ID, and the running minimum slack is kept for the constraint rebasing.
                for (int i = 0; i < tempDeps.Count; i++)
                {
                    DirectionalPathDependency drivingDep = tempDeps[i];
                    if (_tempDepDir == MSPDependencyDirection.Predecessor)
                    {
                        drivingDep.To = dpt;
                        drivingDep.ToUID = dpt.UniqueID;
                    }
                    else
                    {
                        drivingDep.From = dpt;
                        drivingDep.FromUID = dpt.UniqueID;
                    }

                    if (drivingDep.DrivingSlack < minDrivingSlack)
                        minDrivingSlack = drivingDep.DrivingSlack;

                    drivingDeps.Add(drivingDep);
                }
            }

            // Sorting puts the lowest-slack (most driving) dependencies first, which sets the
            // order of recursion and labelling.
            drivingDeps = drivingDeps.OrderBy(pd => pd.DrivingSlack).ToList();
            return drivingDeps;
        }

        /// <summary>
        /// Replaces one link to an inactive task with inferred links from the active path task to
        /// each active task reached through chains of inactive tasks. In the predecessor direction,
        /// the far active task is the From side, with the path-side link's type and the far link's
        /// lag. In the successor direction, the path task is From, with the far link's type and the
        /// path link's lag.
        /// </summary>
        private List<DirectionalPathDependency> GetInferedDependencies(ActiveInactiveDependency activeInactiveDep)
        {
            if (activeInactiveDep == null)
                return new List<DirectionalPathDependency>();

            var activeDependencies = new List<ActiveInactiveDependency>();
            var ipt = InactivePathTask.FromTask(activeInactiveDep.InactiveTask, _mph);
            GetInactiveTaskActiveDependenciesRecursive(ipt, activeDependencies);
            var drivingDeps = new List<DirectionalPathDependency>();
            foreach (var actDep in activeDependencies)
            {
                int inferedDrivingSlack;
                InferedTaskDependency iDep;
                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                {
                    iDep = InferedTaskDependency.Create(actDep.ActiveTask, activeInactiveDep.ActiveTask, activeInactiveDep.Type,
                        actDep.LagMinutes, actDep.LagType);
                    // The far link is passed as the predecessor side and the path link as the
                    // successor side, matching the direction of time.
                    inferedDrivingSlack = GetInferedDependencyDrivingSlack(actDep, activeInactiveDep);
                }
                else
                {
                    iDep = InferedTaskDependency.Create(activeInactiveDep.ActiveTask, actDep.ActiveTask, actDep.Type,
                        activeInactiveDep.LagMinutes, activeInactiveDep.LagType);
                    inferedDrivingSlack = GetInferedDependencyDrivingSlack(activeInactiveDep, actDep);
                }

                var dpd = new DirectionalPathDependency();
                dpd.DrivingSlack = inferedDrivingSlack;
                dpd.MSPDependency = iDep;
                dpd.FromMSPTask = iDep.From;
                dpd.ToMSPTask = iDep.To;
                drivingDeps.Add(dpd);
            }

            return drivingDeps;
        }

        /// <summary>
        /// Follows only links where the inactive task is on the path side in the current direction.
        /// It records active far tasks and recurses into inactive ones, so a chain of several
        /// inactive tasks resolves to the active tasks at its end.
        /// </summary>
        private void GetInactiveTaskActiveDependenciesRecursive(InactivePathTask inactivePathTask, List<ActiveInactiveDependency> activeDependencies)
        {
            if (inactivePathTask == null)
                return;
            if (inactivePathTask.InactiveTask == null)
                return;

            foreach (MSP.TaskDependency taskDep in inactivePathTask.InactiveTask.TaskDependencies.ToArray())
            {
                MSP.Task origPathTask;
                MSP.Task origDepTask;
                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                {
                    origPathTask = taskDep.To;
                    origDepTask = taskDep.From;
                }
                else
                {
                    origPathTask = taskDep.From;
                    origDepTask = taskDep.To;
                }

                var pathTaskUID = _mph.GetTaskUID(origPathTask);
                // Links pointing the other way from this inactive task are ignored.
                if (pathTaskUID != inactivePathTask.UniqueID)
                    continue;

                if (origDepTask.IsActive())
                {
                    var activeDep = ActiveInactiveDependency.Create(origDepTask, inactivePathTask.InactiveTask, taskDep, _mph);
                    activeDependencies.Add(activeDep);
                }
                else
                {
                    var depIpt = InactivePathTask.FromTask(origDepTask, _mph);
                    GetInactiveTaskActiveDependenciesRecursive(depIpt, activeDependencies);
                }
            }
        }

        /// <summary>
        /// Inferred slack starts from a date on the predecessor's active task: its finish for
        /// finish-to-start or finish-to-finish links, otherwise its start. That date is shifted by
        /// lag and compared with the successor's start (finish-to-start, start-to-start) or finish,
        /// in working minutes on the inactive task's calendar. For example, finish Monday 17:00,
        /// lag 0 and start Wednesday 8:00 on an 8-hour calendar give 480.
        /// </summary>
        private int GetInferedDependencyDrivingSlack(ActiveInactiveDependency predDep, ActiveInactiveDependency sucDep)
        {
            DateTime pathTaskDate, dependencyTaskDate;
            var cal = predDep.InactiveTask.TaskCalendar();
            var app = sucDep.ActiveTask.GetApplication();
            //Get Path Task Date
            if (predDep.Type == MSP.PjTaskLinkType.pjFinishToStart || predDep.Type == MSP.PjTaskLinkType.pjFinishToFinish)
                pathTaskDate = predDep.ActiveTask.ScheduledFinish;
            else
                pathTaskDate = predDep.ActiveTask.ScheduledStart;

            pathTaskDate = MSPDependencyUtilities.GetDepEarliestDate(pathTaskDate, predDep.LagMinutes, cal, app,
                MSPDurationUtilities.IsDurationFormatElapsed(predDep.LagType));

            //Get Dependency Task Date
            if (sucDep.Type == MSP.PjTaskLinkType.pjFinishToStart || sucDep.Type == MSP.PjTaskLinkType.pjStartToStart)
                dependencyTaskDate = sucDep.ActiveTask.ScheduledStart;
            else
                dependencyTaskDate = sucDep.ActiveTask.ScheduledFinish;

            //DrivingSlack
            int drivingSlack;
            // A predecessor date later than the successor date gives negative slack, measured the
            // other way round and negated.
            if (pathTaskDate < dependencyTaskDate)
                drivingSlack = (int)app.DateDifference(pathTaskDate, dependencyTaskDate, cal);
            else
                drivingSlack = -(int)app.DateDifference(dependencyTaskDate, pathTaskDate, cal);

            return drivingSlack;
        }

        /// <summary>
        /// Builds the full graph with one path task per unique ID. A task already evaluated is
        /// linked again but not expanded, so shared and repeated tasks are walked once. Slack is
        /// not set here; CalculateAllDepedenciesPathDrivingSlack fills it afterwards.
        /// </summary>
        private void GetAllDependencyPathTaskRecursive(DirectionalPathTask dpt, PrimaryPath parent, Dictionary<int, DirectionalPathTask> dptsAlreadyEvaluated)
        {
            var drivingDeps = GetDirectionalPathDependencies(dpt, out int minDrivingSlack);
            for (int i = 0; i < drivingDeps.Count; i++)
            {
                DirectionalPathDependency dd = drivingDeps[i];
                MSP.Task t;
                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                    t = dd.FromMSPTask;
                else
                    t = dd.ToMSPTask;

                int taskUID = _mph.GetTaskUID(t);
                // With the setting on, finished tasks and anything reached only through them stay
                // out of the graph.
                if (_settings.ExcludeCompletedTasks && t.HasActualFinish())
                    continue;

                DirectionalPathTask newDpt;
                bool hasAlreadyBeenLookedAt = false;
                if (dptsAlreadyEvaluated.ContainsKey(taskUID))
                {
                    hasAlreadyBeenLookedAt = true;
                    newDpt = dptsAlreadyEvaluated[taskUID];
                }
                else
                {
                    newDpt = new DirectionalPathTask()
                    {
                        UniqueID = taskUID,
                        Parent = parent
                    };
                    newDpt.SetTaskProperties(t);
                    parent.PathTasks.Add(newDpt);
                    dptsAlreadyEvaluated.Add(newDpt.UniqueID, newDpt);
                }

                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                    dd.From = newDpt;
                else
                    dd.To = newDpt;

                // Both the dependency and its far task are recorded on dpt, because the slack pass
                // looks up the dependency for each entry in DependencyTasks.
                dpt.Dependencies.Add(dd);
                dpt.DependencyTasks.Add(newDpt);
                if (!hasAlreadyBeenLookedAt)
                    GetAllDependencyPathTaskRecursive(newDpt, parent, dptsAlreadyEvaluated);
            }
        }

        /// <summary>
        /// Second pass of the all-dependencies mode, starting at the focus task whose path slack is
        /// 0.
        /// </summary>
        private void CalculateAllDepedenciesPathDrivingSlack(PrimaryPath allDependenciesPath)
        {
            if (allDependenciesPath.PathTasks.Count == 0)
                return;

            var dptsAlreadyLookedAt = new Dictionary<int, DirectionalPathTask>();
            var firstPathTask = allDependenciesPath.PathTasks[0];
            CalculateAllDependenciesPathDrivingSlackRecursive(firstPathTask, dptsAlreadyLookedAt);
        }

        /// <summary>
        /// Sets each task's path slack to its dependency's slack plus the parent's path slack,
        /// keeping the lowest value over all routes. A task already reached is lowered and
        /// re-walked only when a new route is strictly lower. For example, 0 via one branch and -60
        /// via another ends at -60, and its descendants are recomputed.
        /// </summary>
        private void CalculateAllDependenciesPathDrivingSlackRecursive(DirectionalPathTask dpt, Dictionary<int, DirectionalPathTask> dptsAlreadyLookedAt)
        {
            for (int i = 0; i < dpt.DependencyTasks.Count; i++)
            {
                DirectionalPathTask depTask = dpt.DependencyTasks[i];
                // Matches the link in either orientation so the same lookup serves both
                // directions; the first matching dependency is used.
                var dep = dpt.Dependencies.FirstOrDefault(dpd => (dpd.From.UniqueID == depTask.UniqueID && dpd.To.UniqueID == dpt.UniqueID) ||
                                                                 (dpd.To.UniqueID == depTask.UniqueID && dpd.From.UniqueID == dpt.UniqueID));
                int cumulativeDS = dep.DrivingSlack + dpt.PathDrivingSlack;
                if (dptsAlreadyLookedAt.ContainsKey(depTask.UniqueID))
                {
                    DirectionalPathTask existingDPT = dptsAlreadyLookedAt[depTask.UniqueID];
                    if (existingDPT.PathDrivingSlack <= cumulativeDS)
                        continue;

                    existingDPT.PathDrivingSlack = cumulativeDS;
                    depTask = existingDPT;
                    CalculateAllDependenciesPathDrivingSlackRecursive(depTask, dptsAlreadyLookedAt);
                }
                else
                {
                    depTask.PathDrivingSlack = cumulativeDS;
                    dptsAlreadyLookedAt.Add(depTask.UniqueID, depTask);
                    CalculateAllDependenciesPathDrivingSlackRecursive(depTask, dptsAlreadyLookedAt);
                }
            }
        }

        /// <summary>
        /// A dependency is skipped when either end is missing or its path-side task is not the task
        /// being expanded.
        /// </summary>
        private bool ShouldSkipToNextDependency(MSP.Task pathTask, MSP.Task dependencyTask, int pathTaskUID)
        {
            if (pathTask == null || dependencyTask == null)
                return true;
            if (_mph.GetTaskUID(pathTask) != pathTaskUID)
                return true;

            return false;
        }
        #endregion

        #endregion
        #region Getting Near Paths
        /// <summary>
        /// Builds one near path. Candidates are dependencies from every task already on the
        /// direction path to tasks not yet on it. The chosen ones start branches walked into the
        /// new path, sharing a dictionary of all existing tasks so earlier tasks are not added
        /// again. Returns null when no candidate is found.
        /// </summary>
        private NearSingleDirectionPath GetNearDrivingSlackPath(SingleDirectionPath topLevelParent)
        {
            var nextSDP = new NearSingleDirectionPath(topLevelParent);

            List<DirectionalPathTask> sourcePathTasks = new List<DirectionalPathTask>();
            sourcePathTasks.AddRange(topLevelParent.GetAllPathTasks());

            var currentPathTasksPlusDepTasks = new Dictionary<int, DirectionalPathTask>();
            foreach (var spt in sourcePathTasks)
            {
                currentPathTasksPlusDepTasks.Add(spt.UniqueID, spt);
            }

            var nearPathDeps = GetNearPathDependenciesToFollow(sourcePathTasks, currentPathTasksPlusDepTasks);
            if (nearPathDeps.Count == 0)
                return null;

            foreach (var dep in nearPathDeps)
            {
                var upt = new DirectionalPathTask()
                {
                    Parent = nextSDP
                };

                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                {
                    // The branch's starting slack is the dependency's slack plus the cumulative
                    // slack of the path task it hangs from.
                    upt.PathDrivingSlack = dep.DrivingSlack + dep.To.PathDrivingSlack;
                    upt.SetTaskProperties(dep.FromMSPTask);
                    upt.UniqueID = dep.FromUID;
                    dep.From = upt;
                }
                else
                {
                    upt.PathDrivingSlack = dep.DrivingSlack + dep.From.PathDrivingSlack;
                    upt.SetTaskProperties(dep.ToMSPTask);
                    upt.UniqueID = dep.ToUID;
                    dep.To = upt;
                }

                bool needsLooking = false;
                // A task can already be in the dictionary when an earlier candidate's branch in
                // this same loop reached it. It is then re-walked only if this route gives it
                // lower slack.
                if (!currentPathTasksPlusDepTasks.ContainsKey(upt.UniqueID))
                {
                    nextSDP.PathTasks.Add(upt);
                    currentPathTasksPlusDepTasks.Add(upt.UniqueID, upt);
                    needsLooking = true;
                }
                else
                {
                    var tempUpt = currentPathTasksPlusDepTasks[upt.UniqueID];
                    if (upt.PathDrivingSlack < tempUpt.PathDrivingSlack)
                    {
                        tempUpt.PathDrivingSlack = upt.PathDrivingSlack;
                        upt = tempUpt;
                        needsLooking = true;
                    }
                }

                if (needsLooking)
                {
                    // In NextClosestPath mode the tolerance becomes this branch's own starting
                    // slack in days. For example, 960 minutes at 480 per day gives 2.0, so the
                    // walk keeps dependencies up to that level.
                    if (_settings.NearPathsDefinition == NearDirectionalPathDefinition.NextClosestPath)
                        _drivingSlackUpperLimit = (double)upt.PathDrivingSlack / upt.PathTask.TaskCalendar().MinutesPerDay();

                    GetDrivingSlackPathTasksRecursive(upt, nextSDP, currentPathTasksPlusDepTasks);
                }
            }

            return nextSDP;
        }

        /// <summary>
        /// Re-reads every dependency of each path task with no tolerance filter and fills in the
        /// far task's unique ID. It drops finished tasks when that setting is on, and drops far
        /// tasks already on the direction path.
        /// </summary>
        private List<DirectionalPathDependency> GetPotentialNearPathDependencies(List<DirectionalPathTask> pathTasks,
            Dictionary<int, DirectionalPathTask> existingDptsDictionary)
        {
            var potentialDeps = new List<DirectionalPathDependency>();
            foreach (DirectionalPathTask pt in pathTasks)
            {
                var drivingDeps = GetDirectionalPathDependencies(pt, out int minDrivingSlack);
                foreach (var dd in drivingDeps)
                {
                    MSP.Task t;
                    int taskUID;
                    if (_tempDepDir == MSPDependencyDirection.Predecessor)
                    {
                        t = dd.FromMSPTask;
                        dd.FromUID = _mph.GetTaskUID(t);
                        taskUID = dd.FromUID;
                    }
                    else
                    {
                        t = dd.ToMSPTask;
                        dd.ToUID = _mph.GetTaskUID(t);
                        taskUID = dd.ToUID;
                    }

                    if (_settings.ExcludeCompletedTasks && t.HasActualFinish())
                        continue;

                    if (existingDptsDictionary.ContainsKey(taskUID))
                        continue;

                    potentialDeps.Add(dd);
                }
            }

            return potentialDeps;
        }

        /// <summary>
        /// In NextClosestPath mode only candidates with the lowest total slack (own slack plus the
        /// path task's slack) are kept, ties included. Otherwise candidates are filtered by the
        /// range window. Either way, the result is sorted by the dependency's own slack.
        /// </summary>
        private List<DirectionalPathDependency> GetNearPathDependenciesToFollow(List<DirectionalPathTask> pathTasks,
            Dictionary<int, DirectionalPathTask> existingDptsDictionary)
        {
            var potentialDeps = GetPotentialNearPathDependencies(pathTasks, existingDptsDictionary);
            if (potentialDeps.Count == 0)
                return new List<DirectionalPathDependency>();

            var depToFollow = new List<DirectionalPathDependency>();
            if (_settings.NearPathsDefinition == NearDirectionalPathDefinition.NextClosestPath)
            {
                int minDS;
                if (_tempDepDir == MSPDependencyDirection.Predecessor)
                {
                    minDS = potentialDeps.Min(d => d.DrivingSlack + d.To.PathDrivingSlack);
                    depToFollow = potentialDeps.Where(d => d.DrivingSlack + d.To.PathDrivingSlack == minDS).ToList();
                }
                else
                {
                    minDS = potentialDeps.Min(d => d.DrivingSlack + d.From.PathDrivingSlack);
                    depToFollow = potentialDeps.Where(d => d.DrivingSlack + d.From.PathDrivingSlack == minDS).ToList();
                }
            }
            else
            {
                depToFollow = potentialDeps.Where(d => RangeNearPathShouldFollow(d)).ToList();
                // Raised after filtering, so the next near path's window starts where this one
                // ended. For example, a tolerance of 0 with adder 1 gives (0, 1 day] first, then
                // (1, 2 days].
                _drivingSlackUpperLimit += _settings.NearPathSlackAdder;
            }

            depToFollow = depToFollow.OrderBy(d => d.DrivingSlack).ToList();
            return depToFollow;
        }

        /// <summary>
        /// The window excludes its lower bound and includes its upper bound, using the calendar of
        /// the dependency's far task. With limit 1 day, adder 1 and 480 minutes per day, the window
        /// is (480, 960]: a total of 960 is followed and 480 is not.
        /// </summary>
        private bool RangeNearPathShouldFollow(DirectionalPathDependency d)
        {
            int totalDS;
            MSP.Task pathTask;
            if (_tempDepDir == MSPDependencyDirection.Predecessor)
            {
                pathTask = d.MSPDependency.From;
                totalDS = d.DrivingSlack + d.To.PathDrivingSlack;
            }
            else
            {
                pathTask = d.MSPDependency.To;
                totalDS = d.DrivingSlack + d.From.PathDrivingSlack;
            }

            var cal = pathTask.TaskCalendar();
            var upperLimitVal = (_drivingSlackUpperLimit + _settings.NearPathSlackAdder) * cal.MinutesPerDay(pathTask);
            var lowerLimitVal = _drivingSlackUpperLimit * cal.MinutesPerDay(pathTask);
            // Both the lower and the upper bound are turned into minutes using the calendar.
            if (totalDS > lowerLimitVal && totalDS <= upperLimitVal)
                return true;
            else
                return false;
        }

        #endregion

        #region TraceLogging

        /// <summary>
        /// Labels the primary path "Path 01" and near paths from "Path 02" on, prefixed by
        /// direction only when both directions were requested. The padding check i &lt; 8 matches i
        /// + 2 &lt; 10, so i = 7 gives "Path 09" and i = 8 gives "Path 10".
        /// </summary>
        private void SetTraceLogForDirectionalPath(SingleDirectionPath dp)
        {
            string headerLevel = string.Empty;
            if (_settings.PathDirection == DirectionalPathDirection.Both)
            {
                if (dp.Direction == MSPDependencyDirection.Predecessor)
                    headerLevel = "Predecessors ";
                else
                    headerLevel = "Successors ";
            }

            SetTraceLogValues(dp.PrimaryPath, $"{headerLevel}Path 01");
            for (int i = 0; i < dp.NearPaths.Count; i++)
            {
                string pathNumText;
                if (i < 8)
                    pathNumText = $"Path 0{i + 2}";
                else
                    pathNumText = $"Path {i + 2}";

                SetTraceLogValues(dp.NearPaths[i], $"{headerLevel}{pathNumText}");
            }
        }

        /// <summary>
        /// Without SeparateParallelPaths, every task of the path gets the same label. With it, a
        /// depth-first pass gives each branch a provisional number, and the numbers are then
        /// regrouped and renumbered from 1. The gap before the number is three spaces when the
        /// label contains "successors" in any case, otherwise one.
        /// </summary>
        private void SetTraceLogValues(IDependencyPath<DirectionalPathTask> dp, string logValue)
        {
            if (dp == null || dp.PathTasks.Count == 0)
                return;

            if (_settings.SeparateParallelPaths)
            {
                string space = " ";
                if (logValue.ToLower().Contains("successors"))
                    space = "   ";

                var firstDpt = dp.PathTasks[0];
                int pathNum = 1;
                var uidsAlreadyLogged = new HashSet<int>();
                SetTraceLogRecurrsive(firstDpt, logValue, space, uidsAlreadyLogged, ref pathNum);
                // A near path can start several branches, and tasks not reached from its first
                // task still have no label after the first pass; each is labelled here from its
                // own position.
                if (dp is NearSingleDirectionPath)
                {
                    var skippedPathTasks = dp.PathTasks.Where(dpt => string.IsNullOrWhiteSpace(dpt.TraceLog));
                    foreach (var spt in skippedPathTasks)
                    {
                        SetTraceLogRecurrsive(spt, logValue, space, uidsAlreadyLogged, ref pathNum);
                    }
                }

                OrderDirectionalPathParallelPaths(dp.PathTasks, _settings.DependencyRange, logValue, space);
            }
            else
            {
                dp.PathTasks.ForEach(pt => { pt.TraceLog = logValue; });
            }
        }

        /// <summary>
        /// Groups tasks that share a label and numbers the groups consecutively from startingNum.
        /// In the driving slack range mode, grouping is by label alone and the largest group comes
        /// first, so the biggest branch becomes (1). Otherwise grouping is by the path slack's
        /// string form and then the label, ordered by those keys.
        /// </summary>
        private void OrderDirectionalPathParallelPaths(IEnumerable<IPathTask> pts, PathDependencyRange range, string logValue,
            string space, int startingNum = 1)
        {
            IOrderedEnumerable<IGrouping<(string, string), IPathTask>> groups;
            if (range == PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue)
            {
                groups = pts.GroupBy(item => ((string)null, item.TraceLog))
                    .OrderByDescending(group => group.Count());
            }
            else
            {
                groups = pts.GroupBy(item => (item is DirectionalPathTask dpt ? dpt.PathDrivingSlack.ToString() : null, item.TraceLog))
                    .OrderBy(group => group.Key.Item1).ThenBy(group => group.Key.Item2);
            }

            int newNum = startingNum;
            foreach (var group in groups)
            {
                foreach (var item in group)
                {
                    item.TraceLog = $"{logValue}{space}({newNum})";
                }

                newNum++;
            }
        }

        /// <summary>
        /// Pre-order walk that skips tasks already labelled, so each keeps its first number. The
        /// number is raised after each child returns, so later siblings start new branches. For
        /// example, a focus task with dependency tasks A and B gets focus (1), A (1), B (2); if A
        /// had a child C, B would get (3).
        /// </summary>
        private void SetTraceLogRecurrsive(DirectionalPathTask dpt, string logValue, string space,
            HashSet<int> uidsAlreadyLogged, ref int pathNum)
        {
            if (uidsAlreadyLogged.Contains(dpt.UniqueID))
                return;

            dpt.TraceLog = $"{logValue}{space}({pathNum})";
            uidsAlreadyLogged.Add(dpt.UniqueID);
            foreach (var depTask in dpt.DependencyTasks)
            {
                SetTraceLogRecurrsive(depTask, logValue, space, uidsAlreadyLogged, ref pathNum);
                pathNum++;
            }
        }

        #endregion
    }
}
