using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using MSProj = Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis
{
    /// <summary>
    /// Finds the tasks that drive a parent trace path, or nearly drive it within a slack tolerance,
    /// by walking links out from every task on the parent path and its near-path ancestors. Each
    /// task appears at most once in TracePathTasks, keyed by UID, and keeps the smallest driving
    /// slack found for it.
    /// </summary>
    public class NearPath : TracePathBase, IFocusPointNearPath
    {
        #region Private Fields
        private List<MSProj.Task> _loggingIgnoreTasks;
        private List<IFocusPointTaskPath> _parentPaths;
        private double _maxSlackTolerance;
        #endregion

        #region Constructors
        public NearPath(IFocusPointTaskPath parentPath, ITraceToolsSettings settings, IMSPIntegratedProjectHelper integratedProjectHelper)
        {
            _parentPaths = new List<IFocusPointTaskPath>();
            ParentPath = parentPath;
            _settings = settings;
            _integratedProjHelper = integratedProjectHelper;
        }
        #endregion

        #region Public Properties

        public IFocusPointTaskPath ParentPath { get; }

        public NearDrivingPathOption PathOption { get; set; }
        #endregion

        #region Public Methods

        public void RunPathAnalysis()
        {
            //Have to first traverse all the way up to the highest level near path to get a complete list on tasks to exclude logging them
            SetParentPathChain(ParentPath);
            // The near band is cumulative: this path's own tolerance sits on top of the parent's.
            // For example, 2 days here with 3 days on the parent lets through tasks with more than
            // 3 and at most 5 days of slack.
            _maxSlackTolerance = SlackToleranceValue + ParentPath.SlackToleranceValue;
            // SetParentPathChain always adds ParentPath first, so this count is never zero after
            // that call and the early return does not fire.
            if(_parentPaths.Count == 0)
            {
                return;
            }
            // Tasks already on any ancestor path are not logged again and are not followed as
            // links. The list is rebuilt on every run, so a second run starts clean.
            _loggingIgnoreTasks = new List<MSProj.Task>();
            foreach (var p in _parentPaths)
            {
                p.TracePathTasks.ForEach(tpt => _loggingIgnoreTasks.Add(tpt.Task));
            }
            // The run rebuilds the list from scratch, so results from an earlier run do not carry
            // over.
            TracePathTasks.Clear();
            //Get Near Path Tasks
            GetNearPath();
            //If nothing gathered, the only task on this path having driving dependencies was completed
            //We wont bother adding anything to this list then
            if(TracePathTasks.Count == 0)
            {
                return;
            }
            // In Driving mode only the tasks tied at the lowest slack are kept, unless constraints
            // are ignored, in which case the earlier constraint-aware filtering already decided
            // the set.
            if(PathOption == NearDrivingPathOption.NextClosestPath)
            {
                if (!_settings.IgnoreConstraints)
                {
                    int drivingSlackMin = TracePathTasks.Select(tpt => tpt.DrivingSlackMinutesToFocusTask).Min();
                    TracePathTasks = TracePathTasks.Where(tpt => tpt.DrivingSlackMinutesToFocusTask == drivingSlackMin).ToList();
                }
            }
            else
            {
                // Near mode keeps only the band above the parent's tolerance and up to the
                // cumulative one. Tasks the parent path would already count as driving are dropped
                // here.
                TracePathTasks = TracePathTasks
                    .Where(tpt => tpt.DrivingSlackMinutesToFocusTask <= ConvertSlackTolerance(tpt.Task, _maxSlackTolerance)
                        && tpt.DrivingSlackMinutesToFocusTask > ConvertSlackTolerance(tpt.Task, ParentPath.SlackToleranceValue))
                    .ToList();
            }           
            if (_settings.SeparateParallelPaths)
            {
                OrderParallelPaths();
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Walks up through nested near paths until it reaches a path that is not itself a near
        /// path. Every level is collected, so tasks from the whole chain can be excluded.
        /// </summary>
        private void SetParentPathChain(IFocusPointTaskPath parent)
        {
            _parentPaths.Add(parent);
            var parentNear = parent as IFocusPointNearPath;
            if(parentNear != null)
            {
                SetParentPathChain(parentNear.ParentPath);
            }
        }

        /// <summary>
        /// Gets the immediate near path tasks. This is called for the 
        /// Far Path and its Near Path ancestors
        /// </summary>
        private void GetNearPath()
        {
            // The list arrives sorted by slack ascending and then by later finish first, so index
            // 0 is the closest driver. Any later index that is newly added counts as a parallel
            // branch.
            List<TracePathTask> tptList = GetClosestTracePathTasks();
            if (tptList.Any())
            {
                if (PathOption == NearDrivingPathOption.NextClosestPath)
                {
                    // The comparison is on the value converted to days, so minute differences that
                    // round to the same day count as ties.
                    double minDrivingSlack = tptList.Min(tpt => ConvertDrivingSlackMinutesToDays(tpt));
                    tptList = tptList.Where(tpt => ConvertDrivingSlackMinutesToDays(tpt) == minDrivingSlack).ToList();
                }
                for (int i = 0; i < tptList.Count(); i++)
                {
                    var curTpt = tptList[i];
                    var existingTpt = TracePathTasks.Where(tempTpt => GetUID(tempTpt.Task) == GetUID(curTpt.Task)).FirstOrDefault();
                    //Only add task if it doesn't already exist in the list
                    if (existingTpt == null)
                    {
                        //If it's at least the second on the list, it's a parallel path
                        if(i > 0)
                        {
                            _pathCount++;
                        }
                        TracePathTasks.Add(curTpt);
                        if (!_loggingIgnoreTasks.Any(it => GetUID(it) == GetUID(curTpt.Task)))
                        {
                            SetTraceLog(curTpt, PathType);
                        }
                        //We still need to recursively find the driving tasks behind this task
                        //in case they are all driving and part of a Far Path too.
                        SetTracePathTasksRecursive(curTpt);
                    }
                    else
                    {
                        // A task reached again by a route with less slack takes over that slack
                        // and dependency. It is then re-expanded, because its own drivers may now
                        // fall inside the tolerance. Requiring a strict decrease keeps cycles from
                        // recursing forever.
                        if (existingTpt.DrivingSlackMinutesToFocusTask > curTpt.DrivingSlackMinutesToFocusTask)
                        {
                            //If smaller, use the new driving slack value, as well as the new Path Dependency
                            //We wouldn't have to set the driving path task recursively again, because the driving path
                            //task already exists
                            existingTpt.DrivingSlackMinutesToFocusTask = curTpt.DrivingSlackMinutesToFocusTask;
                            existingTpt.PathDependency = curTpt.PathDependency;
                            //But we might have to. Update. Because it signifies a new path branching off parallel to the path we
                            //already traversed. It wouldn't have called it before this since it already
                            //had a driving path to the focus point other than the task we are currently checking
                            SetTracePathTasksRecursive(existingTpt);
                        }
                    }
                }
            }
        }

        private List<TracePathTask> GetClosestTracePathTasks()
        {
            List<TracePathTask> allNearTaskList = new List<TracePathTask>();
            foreach (var p in _parentPaths)
            {
                foreach (var tpt in p.TracePathTasks)
                {
                    var dependencies = GetUnignoredDependencies(tpt.Task);
                    if (dependencies.Any())
                    {
                        List<TracePathDependency> driversList = GetTracePathDependenciesList(dependencies);
                        // Links with zero slack are dropped, because they already drive the parent
                        // path and so belong to it, not to a near path.
                        driversList = driversList.Where(tpd => tpd.DrivingSlackMinutes > 0).ToList();
                        if (driversList.Any())
                        {
                            if (PathOption == NearDrivingPathOption.NextClosestPath)
                            {
                                double minDrivingSlack = 0;
                                minDrivingSlack = driversList.Min(tpd => ConvertDrivingSlackMinutesToDays(tpd));
                                // minDrivingSlack is always above zero here, since zero-slack
                                // links were removed just above, so this guard always passes.
                                if (minDrivingSlack > 0)
                                {                                   
                                    driversList = driversList.Where(tpd => ConvertDrivingSlackMinutesToDays(tpd) == minDrivingSlack).ToList();
                                }
                            }
                            else
                            {
                                driversList = driversList.Where(tpd => IsDependencyWithinSlackTolerance(tpd, tpt)).ToList();
                            }
                            allNearTaskList.AddRange(GetTracePathTasks(driversList, tpt));
                        }
                    }
                }
            }
            //May not be necessary to sort, since it is also sorted
            //before being passed to the Trace Path Tasks List
            //But it there is a risk of messing the list up.
            return allNearTaskList.OrderBy(tempTpt => tempTpt.DrivingSlackMinutesToFocusTask).ThenByDescending(tempTpt => tempTpt.Task.Finish).ToList();
        }

        /// <summary>
        /// Returns only links whose other end is not on an ancestor path. The result is null when
        /// TracePathOption is neither Predecessors nor Successors, and Any() on it then throws.
        /// </summary>
        private List<MSProj.TaskDependency> GetUnignoredDependencies(MSProj.Task t)
        {
            List<MSProj.TaskDependency> dependencies = null;
            switch(_settings.TracePathOption)
            {
                case PathDirection.Predecessors:
                    dependencies = GetPredecessorDependenciesFromTask(t);
                    if (dependencies.Any())
                    {
                        dependencies = dependencies.Where(tDep => !_loggingIgnoreTasks.Any(it => GetUID(it) == GetUID(tDep.From))).ToList();
                    }
                    break;
            }
            if(_settings.TracePathOption == PathDirection.Successors)
            {
                dependencies = GetSuccessorDependenciesFromTask(t);
                if (dependencies.Any())
                {
                    dependencies = dependencies.Where(tDep => !_loggingIgnoreTasks.Any(it => GetUID(it) == GetUID(tDep.To))).ToList();
                }
            }
            return dependencies;
        }

        /// <summary>
        /// Sets all driving paths recursively.
        /// </summary>
        /// <param name="tpt"></param>
        private new void SetTracePathTasksRecursive(TracePathTask tpt)
        {
            //Because we can have multiple paths that hit the focus point at the same time,
            //We have to jump off the next task AND drilldown all tasks.
            List<TracePathTask> taskList = GetTaskDrivers(tpt);
            // A null list only comes from a null tpt. An empty list just ends this branch.
            if(taskList == null)
            {
                return;
            }
            for (int i = 0; i < taskList.Count(); i++)
            {
                var curTpt = taskList[i];
                var existingTpt = TracePathTasks.Where(tempTpt => GetUID(tempTpt.Task) == GetUID(curTpt.Task)).FirstOrDefault();
                if (existingTpt == null)
                {
                    //Increment the path count if it is the second or greater
                    //driving path tasks provided list of dependencies
                    if (i > 0 || MSPDependencyUtilities.GetDrivingSlack(curTpt.PathDependency.TaskDependency) > 0)
                    {
                        _pathCount++;
                    }
                    TracePathTasks.Add(curTpt);
                    if (!_loggingIgnoreTasks.Any(it => GetUID(it) == GetUID(curTpt.Task)))
                    {
                        SetTraceLog(curTpt, PathType);
                    }
                    SetTracePathTasksRecursive(curTpt);
                }
                else
                {
                    //Should jump onto this task's series of dependencies only if
                    //the driving slack is lower then the existing one.
                    //That basically means that a new driving path was created to get this far.
                    //Otherwise, we risk infinite loops of the same series of tasks and would be wasting our time
                    if (existingTpt.DrivingSlackMinutesToFocusTask > curTpt.DrivingSlackMinutesToFocusTask)
                    {
                        existingTpt.DrivingSlackMinutesToFocusTask = curTpt.DrivingSlackMinutesToFocusTask;
                        existingTpt.PathDependency = curTpt.PathDependency;
                        // This is the same rule as in GetNearPath: re-expand only when the slack
                        // strictly drops. Without that, the re-expansion could loop through cyclic
                        // links.
                        SetTracePathTasksRecursive(existingTpt);
                    }
                }
            }
        }

        /// <summary>
        /// Gets the list of line items of dependencies causing the task immediately driving this path and others driving it in the same series tasks
        /// </summary>
        /// <returns>The task drivers.</returns>
        /// <param name="tpt">Trace Path Task</param>
        private List<TracePathTask> GetTaskDrivers(TracePathTask tpt)
        {
            List<TracePathTask> lm = null;
            if (tpt != null)
            {
                List<TracePathDependency> nearPathlList = new List<TracePathDependency>();
                switch (_settings.TracePathOption)
                {
                    case PathDirection.Predecessors:
                        nearPathlList = GetDrivingDependencies(tpt);
                        nearPathlList = nearPathlList.Where(tpd => !_loggingIgnoreTasks.Any(tsk => GetUID(tsk) == GetUID(tpd.TaskDependency.From))).ToList();
                        break;
                    case PathDirection.Successors:
                        nearPathlList = GetDrivenDependencies(tpt);
                        nearPathlList = nearPathlList.Where(tpd => !_loggingIgnoreTasks.Any(tsk => GetUID(tsk) == GetUID(tpd.TaskDependency.To))).ToList();
                        break;
                }
                //May not be necessary to sort, since it is also sorted
                //before being passed to the Trace Path Tasks List
                //But it there is a risk of messing the list up.
                lm = GetTracePathTasks(nearPathlList, tpt).OrderBy(tempTpt => tempTpt.DrivingSlackMinutesToFocusTask).ThenByDescending(tempTpt => tempTpt.Task.Finish).ToList();
            }
            return lm;
        }

        private List<TracePathDependency> GetDrivingDependencies(TracePathTask tpt)
        {
            // ToArray copies the interop collection so LINQ can filter it. The direction is then
            // chosen by comparing UIDs with the link's To or From end.
            var dependencies = tpt.Task.TaskDependencies.ToArray().ToList();
            List<TracePathDependency> lm = new List<TracePathDependency>();
            dependencies = dependencies.Where(tDep => GetUID(tDep.To) == GetUID(tpt.Task)).ToList();
            if (dependencies.Any())
            {
                if (_settings.ExcludeCompletedTasks)
                {
                    // Only the far end's completion is checked. A completed task that is already
                    // on the path is still expanded.
                    dependencies = dependencies.Where(tDep => tDep.From.PercentComplete < 100).ToList();
                }
                lm = GetNearPathTaskDrivingDependencies(dependencies, tpt);
            }
            return lm;
        }

        private List<TracePathDependency> GetDrivenDependencies(TracePathTask tpt)
        {
            var dependencies = tpt.Task.TaskDependencies.ToArray().ToList();
            List<TracePathDependency> lm = new List<TracePathDependency>();
            dependencies = dependencies.Where(tDep => GetUID(tDep.From) == GetUID(tpt.Task)).ToList();
            if (dependencies.Any())
            {
                if (_settings.ExcludeCompletedTasks)
                {
                    dependencies = dependencies.Where(tDep => tDep.To.PercentComplete < 100).ToList();
                }
                lm = GetNearPathTaskDrivingDependencies(dependencies, tpt);
            }
            return lm;
        }

        private List<TracePathDependency> GetNearPathTaskDrivingDependencies(List<MSProj.TaskDependency> tDeps, TracePathTask tpt)
        {
            List<TracePathDependency> lm = new List<TracePathDependency>();
            if (tDeps != null)
            {
                
                lm = GetTracePathDependenciesList(tDeps);
                // With GetAllDependencies set, every link is returned with no slack filter at all.
                if (lm.Any() && !_settings.GetAllDependencies)
                {
                    MSProj.Task closestTask;
                    if (_settings.TracePathOption == PathDirection.Successors)
                    {
                        // For successors, the constraint check uses the task at the far end of the
                        // first link. For predecessors, it uses the current task itself.
                        closestTask = lm.FirstOrDefault().TaskDependency.To;
                    }
                    else
                    {
                        closestTask = tpt.Task;
                    }
                    if (_settings.IgnoreConstraints)
                    {
                        // When constraints are ignored and the task is not As Soon As Possible,
                        // the lowest-slack links are kept even if they lie outside the tolerance.
                        // This way a constrained task still yields some driver.
                        if ((MSProj.PjConstraint)closestTask.ConstraintType != MSProj.PjConstraint.pjASAP)
                        {
                            int minDrivingSlack = lm.Min(tpd => tpd.DrivingSlackMinutes);
                            if (PathOption == NearDrivingPathOption.NextClosestPath)
                            {
                                lm = lm.Where(tpd => tpd.DrivingSlackMinutes == minDrivingSlack
                                    || tpd.DrivingSlackMinutes <= ConvertSlackTolerance(tpd.TaskDependency, _settings.PathSlackToleranceValue)
                                ).ToList();
                            }
                            else
                            {
                                // In near mode a link's slack is added to the slack already built
                                // up to the focus task, so the tolerance limits the total along
                                // the whole route, not just one hop.
                                lm = lm.Where(tpd => tpd.DrivingSlackMinutes == minDrivingSlack
                                    || tpd.DrivingSlackMinutes + tpt.DrivingSlackMinutesToFocusTask <= ConvertSlackTolerance(tpd.TaskDependency, _maxSlackTolerance)
                                ).ToList();
                            }
                            return lm;
                        }
                    }
                    if (PathOption == NearDrivingPathOption.NextClosestPath)
                    {
                        // Driving mode measures each link against the single-path tolerance from
                        // settings, not against the cumulative near tolerance.
                        lm = lm.Where(tpd => tpd.DrivingSlackMinutes <= ConvertSlackTolerance(tpd.TaskDependency, _settings.PathSlackToleranceValue)).ToList();
                    }
                    else
                    {
                        lm = lm.Where(tpd => tpd.DrivingSlackMinutes + tpt.DrivingSlackMinutesToFocusTask <= ConvertSlackTolerance(tpd.TaskDependency, _maxSlackTolerance)).ToList();
                    }
                }
            }
            return lm;
        }

        #endregion

        #region Slack Tolerance

        private bool IsDependencyWithinSlackTolerance(TracePathDependency tpd, TracePathTask tpt)
        {
            var pathCurrentDrivingSlack = GetPathCurrentDrivingSlack(tpt, tpd);
            // The total slack must be above the parent's own band and at most the cumulative band.
            // A value exactly equal to the parent tolerance is treated as the parent's, not as
            // near.
            if (pathCurrentDrivingSlack <= ConvertSlackTolerance(tpd.TaskDependency, _maxSlackTolerance)
                          && pathCurrentDrivingSlack > ConvertSlackTolerance(tpd.TaskDependency, ParentPath.SlackToleranceValue))
            {
                return true;
            }
            return false;
        }
        #endregion
    }
}
