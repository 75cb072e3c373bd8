/*
 * Traces the primary dependency path from a focus task through Microsoft Project dependencies,
 * collecting each reached task once with its driving slack to the focus task. RunPathAnalysis
 * seeds the list with the focus task and walks drivers depth first. Each step reads predecessor or
 * successor links according to the trace option, sorts them by slack and, unless all dependencies
 * are wanted, drops those above tolerance. The collected list may then be filtered by slack and
 * ordered into parallel paths.
 */
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using CyraVik.Common.Logging;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.DependencyAnalysis
{

    public class PrimaryPath : TracePathBase, IFocusPointTaskPath
    {
        public PrimaryPath(ISSILogger logger, ITraceToolsSettings settings, IMSPIntegratedProjectHelper integratedProjectHelper)
        {
            _logger = logger;
            _settings = settings;
            _integratedProjHelper = integratedProjectHelper;
        }

        public void RunPathAnalysis()
        {
            if (PathFocusTask != null)
            {
                // Clearing lets the same instance run again; the focus task must then be added
                // first so it sits at index 0 as the recursion root.
                TracePathTasks.Clear();
                InitializeFocusTask();
                SetTracePathTasksRecursive(TracePathTasks[0]);

                // Skipped when all dependencies are wanted or constraints are ignored; otherwise a
                // task stays only if its slack to the focus task is within the tolerance converted
                // for that task.
                if (!_settings.GetAllDependencies && !_settings.IgnoreConstraints)
                {
                    TracePathTasks = TracePathTasks.Where(tpt =>
                            tpt.DrivingSlackMinutesToFocusTask <= 
                            ConvertSlackTolerance(tpt.Task, SlackToleranceValue)).ToList();
                }

                if (_settings.SeparateParallelPaths)
                {
                    OrderParallelPaths();
                }
            }
        }

        private void InitializeFocusTask()
        {
            var tpt = new TracePathTask
            {
                Task = PathFocusTask,
                PathFocusTask = PathFocusTask,
                DrivingSlackMinutesToFocusTask = 0,
            };

            SetTraceLog(tpt, PathType);

            TracePathTasks.Add(tpt);
        }
        
        private void SetTracePathTasksRecursive(TracePathTask tpt)
        {
            // Drivers arrive sorted by slack to the focus task, so index 0 continues the current
            // path and each later new driver opens another parallel path, counted in _pathCount.
            var moreTasks = GetTaskDrivers(tpt);
            if (moreTasks == null)
            {
                return;
            }

            for (int i = 0; i < moreTasks.Count(); i++)
            {
                var curTpt = (moreTasks[i]);
                // A task already collected, matched by unique ID, is not walked again, so shared
                // drivers are not repeated.
                if (!TracePathTasks.Any(tempTpt =>
                    GetUID(tempTpt.Task) == GetUID(curTpt.Task)))
                {
                    if (i > 0)
                    {
                        _pathCount++;
                    }

                    TracePathTasks.Add(curTpt);

                    SetTraceLog(curTpt, PathType);

                    SetTracePathTasksRecursive(curTpt);
                }
                else if (_settings.GetAllDependencies)
                {
                    // With all dependencies wanted, a repeat visit replaces the stored entry only
                    // when it reaches the task with less slack, then re-walks its drivers from
                    // that better route. Example: an entry stored at 480 minutes and reached again
                    // at 0 is replaced; reached again at 960, nothing changes.
                    var curPath = TracePathTasks
                        .Where(tempTpt => GetUID(tempTpt.Task) == GetUID(curTpt.Task)).FirstOrDefault();

                    if (curPath != null
                    && curTpt.DrivingSlackMinutesToFocusTask < curPath.DrivingSlackMinutesToFocusTask)
                    {
                        TracePathTasks.Remove(curPath);
                        TracePathTasks.Add(curTpt);

                        SetTraceLog(curTpt, PathType);

                        SetTracePathTasksRecursive(curTpt);
                    }
                }
            }
        }

        private List<TracePathTask> GetTaskDrivers(TracePathTask tpt)
        {
            if (tpt != null)
            {
                List<TracePathDependency> tDeps = null;

                // Predecessors are followed when tracing backward and successors when tracing
                // forward; the same driving-link filter serves both.
                if (_settings.TracePathOption == PathDirection.Predecessors)
                {
                    tDeps = GetDrivingDependencies(tpt);
                }
                if (_settings.TracePathOption == PathDirection.Successors)
                {
                    tDeps = GetDrivenDependencies(tpt);
                }

                var driverList = GetTracePathTasks(tDeps, tpt);
                return driverList.OrderBy(tempTpt => tempTpt.DrivingSlackMinutesToFocusTask).ToList();
            }
            return null;
        }

        private List<TracePathDependency> GetDrivingDependencies(TracePathTask tpt)
        {
            var tDeps = new List<TracePathDependency>();
            var pTaskDeps = GetPredecessorDependenciesFromTask(tpt.Task);
            if (pTaskDeps.Any())
            {
                tDeps = GetPrimaryPathTaskDrivingDependencies(pTaskDeps, tpt); //PRIMARY PATH SPECIFIC
            }
            return tDeps;
        }

        private List<TracePathDependency> GetDrivenDependencies(TracePathTask tpt)
        {
            var tDeps = new List<TracePathDependency>();
            var sTaskDeps = GetSuccessorDependenciesFromTask(tpt.Task);
            if (sTaskDeps.Any())
            {
                tDeps = GetPrimaryPathTaskDrivingDependencies(sTaskDeps, tpt); //PRIMARY PATH SPECIFIC
            }
            return tDeps;
        }

        private List<TracePathDependency> GetPrimaryPathTaskDrivingDependencies(
            List<Microsoft.Office.Interop.MSProject.TaskDependency> tDeps, TracePathTask tpt)
        {
            var tpdList = new List<TracePathDependency>();

            if (tDeps == null)
            {
                return tpdList;
            }

            tpdList = GetTracePathDependenciesList(tDeps);

            if (tpdList.Count == 0)
            {
                return tpdList;
            }

            // Ascending order puts the least-slack link first, which the successor branch below
            // reads through FirstOrDefault.
            tpdList = tpdList.OrderBy(tpd => tpd.DrivingSlackMinutes).ToList();

            if (!_settings.GetAllDependencies)
            {
                Microsoft.Office.Interop.MSProject.Task toOrFromTask; //MSP Task

                // For successors the constraint checked is on the driven task of the least-slack
                // link; for predecessors it is on the current task itself.
                if (_settings.TracePathOption == PathDirection.Successors)
                {
                    toOrFromTask = tpdList.FirstOrDefault().TaskDependency.To;
                }
                else
                {
                    toOrFromTask = tpt.Task;
                }

                // When constraints are ignored and that task is not As Soon As Possible, the
                // least-slack links survive even above tolerance so the trace can continue past
                // the constraint. Example: slacks 480 and 960 with a tolerance converting to 0
                // keep the 480 link, where the plain filter would keep none.
                if (_settings.IgnoreConstraints &&
                    (Microsoft.Office.Interop.MSProject.PjConstraint)toOrFromTask.ConstraintType != Microsoft.Office.Interop.MSProject.PjConstraint.pjASAP)
                {
                    int minDrivingSlack = tpdList.Min(tpd => tpd.DrivingSlackMinutes);

                    tpdList = tpdList.Where(tpd =>
                    tpd.DrivingSlackMinutes == minDrivingSlack ||
                    tpd.DrivingSlackMinutes <= ConvertSlackTolerance(tpd.TaskDependency, SlackToleranceValue)).ToList();
                }
                else
                {
                    tpdList = tpdList.Where(tpd => 
                    tpd.DrivingSlackMinutes <= ConvertSlackTolerance(tpd.TaskDependency, SlackToleranceValue)).ToList();
                }
            }

            return tpdList;
        }
    }
}
