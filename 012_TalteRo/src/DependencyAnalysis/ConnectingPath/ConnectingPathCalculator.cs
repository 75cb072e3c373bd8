/*
 * Finds the tasks that link two Project tasks through chains of dependencies and annotates them. A
 * forward walk over successors from one endpoint and a backward walk over predecessors from the
 * other each collect tasks that fall inside a date window, and the tasks found by both walks form
 * the path. The path's dependencies are then limited to links between path tasks. Optional
 * cumulative driving slack is then spread from the start and to the end, and trace labels number
 * the parallel branches. The settings for a call are kept in a field that the later steps read, so
 * GetConnectingPath sets it before building.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public partial class ConnectingPathCalculator
    {
        /// <summary>
        /// Settings for the current GetConnectingPath call, overwritten on each call. When null,
        /// slack propagation and parallel-path numbering are both off.
        /// </summary>
        private ConnectingPathSettings _settings;

        /// <summary>
        /// Every UID lookup, dependency enumeration and external-task lookup in this class goes
        /// through this helper.
        /// </summary>
        public ConnectingPathCalculator(IMSPIntegratedProjectHelper mph)
        {
            _mph = mph;
        }

        public ConnectingPath GetConnectingPath(Project prj, Task t1, Task t2, ConnectingPathSettings settings = null)
        {
            // Null input gives an empty path object, while the no-path cases further down return
            // null.
            if (t1 == null || t2 == null || prj == null) return ConnectingPath.Empty();

            _settings = settings;

            GetFirstAndLastTask(t1, t2, out var firstTask, out var lastTask);
            var firstUID = _mph.GetTaskUID(firstTask);
            var lastUID = _mph.GetTaskUID(lastTask);
            // Start and end must be different tasks: the same task passed twice, or two tasks with
            // the same UID, throws.
            if (firstUID == lastUID) throw new ConnectingPathSameStartAndEndPointException();

            var start = ConnectingPathPoint.FromTask(firstTask, firstUID);
            var end = ConnectingPathPoint.FromTask(lastTask, lastUID);

            // The forward pass walks successors from start and is bounded by end. The backward
            // pass walks predecessors from end and is bounded by start. A task belongs on the path
            // only if both passes reach it.
            var forwardPass = GetForwardOrBackwardPass(start, MSPDependencyDirection.Successor, end);
            var backwardPass = GetForwardOrBackwardPass(end, MSPDependencyDirection.Predecessor, start);

            // Each pass must reach the other endpoint; otherwise no qualifying chain joins them
            // and null is returned.
            if (forwardPass.Count == 0 || backwardPass.Count == 0) return null;
            if (!forwardPass.ContainsKey(lastUID) || !backwardPass.ContainsKey(firstUID)) return null;

            var cp = BuildConnectingPathFromDictionary(start, end, backwardPass, forwardPass);
            if (cp.PathTasks.Count < 2) return null;

            return cp;
        }

        private static void GetFirstAndLastTask(Task t1, Task t2, out Task firstTask, out Task lastTask)
        {
            // When both tasks have the same scheduled start, t1 stays first.
            bool t1IsFirst = t1.ScheduledStart <= t2.ScheduledStart;
            firstTask = t1IsFirst ? t1 : t2;
            lastTask = t1IsFirst ? t2 : t1;

            // If the earlier task has no successors, or the later one has no predecessors, the two
            // are swapped. For example, A starts before B but only B has successors. The swapped
            // order is not checked again.
            if (string.IsNullOrWhiteSpace(firstTask.Successors) || string.IsNullOrWhiteSpace(lastTask.Predecessors))
            {
                var firstHelpItem = firstTask;
                firstTask = lastTask;
                lastTask = firstHelpItem;
            }
        }

        private ConnectingPath BuildConnectingPathFromDictionary(ConnectingPathPoint start, ConnectingPathPoint end, Dictionary<int, ConnectingPathTask> backwardPass, Dictionary<int, ConnectingPathTask> forwardPass)
        {
            if (start == null || end == null || backwardPass == null || forwardPass == null) return null;
            // Each pass is keyed by its own root, which GetForwardOrBackwardPass adds before
            // walking.
            if (!forwardPass.ContainsKey(start.UniqueID) || !backwardPass.ContainsKey(end.UniqueID)) return null;

            var cp = new ConnectingPath(start, end);
            // Start is added first and end last, and SetTraceLogValues begins its walk at
            // PathTasks[0]. The tasks in between are the UIDs found by both passes, taken as the
            // forward pass's objects.
            var connectingPathTasks = new Dictionary<int, ConnectingPathTask>() { { start.UniqueID, forwardPass[start.UniqueID] } };
            foreach (var uid in backwardPass.Keys)
            {
                if (uid == start.UniqueID || uid == end.UniqueID || !forwardPass.ContainsKey(uid)) continue;
                connectingPathTasks.Add(uid, forwardPass[uid]);
            }
            // End is taken from the backward pass, where it is the root object.
            connectingPathTasks.Add(end.UniqueID, backwardPass[end.UniqueID]);

            foreach (var cptUID in connectingPathTasks.Keys)
            {
                var cpt = connectingPathTasks[cptUID];
                // Parent is set here because slack propagation later flags negative slack on it.
                cpt.Parent = cp;
                // Only links whose other task is also on the path are kept, so links that leave
                // the path are dropped.
                cpt.ForwardDependencies.AddRange(GetConnectingPathTaskDependencies(connectingPathTasks, cpt, MSPDependencyDirection.Successor));
                cpt.BackwardDependencies.AddRange(GetConnectingPathTaskDependencies(connectingPathTasks, cpt, MSPDependencyDirection.Predecessor));
                cp.PathTasks.Add(cpt);
            }

            // The two propagations write separate fields, so either can run without the other.
            if (_settings != null && _settings.CalculateDrivingSlackFromStartTask)
            {
                PopulateDrivingSlackValues(cp, MSPDependencyDirection.Successor);
            }

            if (_settings != null && _settings.CalculateDrivingSlackToEndTask)
            {
                PopulateDrivingSlackValues(cp, MSPDependencyDirection.Predecessor);
            }

            // Labels are set last because the branch walk follows the forward dependencies built
            // above.
            SetTraceLogValues(cp);

            return cp;
        }

        /// <summary>
        /// Returns one task's links in the given direction as path dependencies, skipping any link
        /// whose other task is not a key in connectingPathTasks.
        /// </summary>
        private List<ConnectingPathDependency> GetConnectingPathTaskDependencies(Dictionary<int, ConnectingPathTask> connectingPathTasks, ConnectingPathTask cpt, MSPDependencyDirection depDir)
        {
            var list = new List<ConnectingPathDependency>();
            var deps = Array.Empty<TaskDependency>();

            if (depDir == MSPDependencyDirection.Predecessor) deps = cpt.PathTask.PredecessorDependencies(_mph);
            else deps = cpt.PathTask.SuccessorDependencies(_mph);

            foreach (var dep in deps)
            {
                Task internalTask;

                if (depDir == MSPDependencyDirection.Predecessor) internalTask = dep.From;
                else internalTask = dep.To;

                // For an external task, the helper's source task replaces it when one is returned,
                // so that its UID can match a path entry. When the helper returns null, the
                // external task's own UID is used.
                if (internalTask.ExternalTask)
                {
                    var extTask = _mph.GetExternalDependencySourceTask(dep, true);
                    if (extTask != null)
                    {
                        internalTask = extTask;
                    }
                }

                var internalUID = _mph.GetTaskUID(internalTask);

                if (!connectingPathTasks.ContainsKey(internalUID)) continue;

                // DrivingSlack here is the link's own value, before any accumulation.
                var cpDep = new ConnectingPathDependency() { DrivingSlack = dep.DrivingSlack(), MSPDependency = dep };
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    cpDep.From = connectingPathTasks[internalUID];
                    cpDep.FromUID = internalUID;
                    cpDep.FromMSPTask = cpDep.From.PathTask;
                    cpDep.To = cpt;
                    cpDep.ToUID = cpt.UniqueID;
                    cpDep.ToMSPTask = cpt.PathTask;
                }
                if (depDir == MSPDependencyDirection.Successor)
                {
                    cpDep.From = cpt;
                    cpDep.FromUID = cpt.UniqueID;
                    cpDep.FromMSPTask = cpt.PathTask;
                    cpDep.To = connectingPathTasks[internalUID];
                    cpDep.ToUID = internalUID;
                    cpDep.ToMSPTask = cpDep.To.PathTask;
                }

                list.Add(cpDep);
            }

            return list;
        }

        /// <summary>
        /// Seeds the root with 0: the end task when walking predecessors, the start task when
        /// walking successors. Values then spread outward over the path's dependencies.
        /// </summary>
        private void PopulateDrivingSlackValues(ConnectingPath cp, MSPDependencyDirection depDir)
        {
            if (cp == null) return;

            var cpts = cp.PathTasks.ToDictionary(x => x.UniqueID);
            ConnectingPathTask cpt;
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                cpt = cpts[cp.End.UniqueID];
                cpt.DrivingSlackMinutesToEndTask = 0;
            }
            else
            {
                cpt = cpts[cp.Start.UniqueID];
                cpt.DrivingSlackMinutesFromStartTask = 0;
            }

            // Visited set: a task reached for the first time always takes the value, and a task
            // already visited only takes a smaller one.
            var lookedAtCpts = new Dictionary<int, ConnectingPathTask>();
            lookedAtCpts.Add(cpt.UniqueID, cpt);

            PopulateDrivingSlackValuesRecursive(cpt, lookedAtCpts, depDir);
        }

        /// <summary>
        /// Example from start S at 0, with links S-&gt;B (slack 2), S-&gt;A (slack 5) and A-&gt;B
        /// (slack 3), all tasks active. S-&gt;B sets B to 2. S-&gt;A sets A to 5, and A-&gt;B then
        /// gives 8, which is not below 2, so B stays 2.
        /// </summary>
        private void PopulateDrivingSlackValuesRecursive(ConnectingPathTask cpt, Dictionary<int, ConnectingPathTask> lookedAtCpts, MSPDependencyDirection depDir)
        {
            List<ConnectingPathDependency> cpds;
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                cpds = cpt.BackwardDependencies;
            }
            else
            {
                cpds = cpt.ForwardDependencies;
            }

            // Lower-slack links are followed first, so small values tend to be set before larger
            // ones.
            cpds = cpds.OrderBy(x => x.DrivingSlack).ToList();

            foreach (var cpd in cpds)
            {
                var drivingSlackVal = cpd.DrivingSlack;
                ConnectingPathTask cptOpposite;
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    cptOpposite = cpd.From;
                    // In both directions the active check is on the link's From task: cptOpposite
                    // here, and cpt in the successor case. An inactive From task makes the link's
                    // own slack count as zero.
                    drivingSlackVal = SetDrivingSlackConsiderActiveStatus(drivingSlackVal, cpt.DrivingSlackMinutesToEndTask, cptOpposite);
                }
                else
                {
                    cptOpposite = cpd.To;
                    drivingSlackVal = SetDrivingSlackConsiderActiveStatus(drivingSlackVal, cpt.DrivingSlackMinutesFromStartTask, cpt);
                }

                // Any negative cumulative value marks the whole path.
                if (drivingSlackVal < 0 && !cpt.Parent.HasNegativeDrivingSlack) cpt.Parent.HasNegativeDrivingSlack = true;

                if (lookedAtCpts.ContainsKey(cptOpposite.UniqueID))
                {
                    var shouldGoDeeper = false;
                    if (depDir == MSPDependencyDirection.Predecessor && cptOpposite.DrivingSlackMinutesToEndTask > drivingSlackVal)
                    {
                        cptOpposite.DrivingSlackMinutesToEndTask = drivingSlackVal;
                        shouldGoDeeper = true;
                    }
                    else if (depDir == MSPDependencyDirection.Successor && cptOpposite.DrivingSlackMinutesFromStartTask > drivingSlackVal)
                    {
                        cptOpposite.DrivingSlackMinutesFromStartTask = drivingSlackVal;
                        shouldGoDeeper = true;
                    }

                    // Recursion follows only a decrease, so a revisit that changes nothing stops
                    // there.
                    if (shouldGoDeeper)
                    {
                        PopulateDrivingSlackValuesRecursive(cptOpposite, lookedAtCpts, depDir);
                    }
                }
                else
                {
                    if (depDir == MSPDependencyDirection.Predecessor) cptOpposite.DrivingSlackMinutesToEndTask = drivingSlackVal;
                    else cptOpposite.DrivingSlackMinutesFromStartTask = drivingSlackVal;

                    lookedAtCpts.Add(cptOpposite.UniqueID, cptOpposite);

                    PopulateDrivingSlackValuesRecursive(cptOpposite, lookedAtCpts, depDir);
                }
            }
        }

        /// <summary>
        /// An active task adds the link slack to the accumulated value: 480 and 120 give 600. An
        /// inactive task passes the accumulated 120 through unchanged.
        /// </summary>
        private int SetDrivingSlackConsiderActiveStatus(int drivingSlackVal, int adder, ConnectingPathTask cpt)
        {
            if (cpt.PathTask.IsActive())
            {
                drivingSlackVal += adder;
            }
            else
            {
                drivingSlackVal = adder;
            }

            return drivingSlackVal;
        }

        /// <summary>
        /// Collects the tasks reached from start in one direction, each with the link that reached
        /// it. The start task itself is not included. The stop set is the end task's direct
        /// predecessors or successors, and nothing is collected if start has no links that way or
        /// the stop set is empty.
        /// </summary>
        private Dictionary<int, ConnectingPathTaskInfo> GetDependencyTaskInfo(ConnectingPathPoint start, MSPDependencyDirection depDir, ConnectingPathPoint end)
        {
            var ret = new Dictionary<int, ConnectingPathTaskInfo>();

            HashSet<int> stopUIDs = null;
            if ((depDir == MSPDependencyDirection.Predecessor && !string.IsNullOrWhiteSpace(start.PointTask.Predecessors))
                || (depDir == MSPDependencyDirection.Successor && !string.IsNullOrWhiteSpace(start.PointTask.Successors))
               )
            {
                var stopTasks = (depDir == MSPDependencyDirection.Predecessor)
                    ? end.PointTask.PredecessorTasks.ToArray()
                    : end.PointTask.SuccessorTasks.ToArray();

                stopUIDs = new HashSet<int>(stopTasks.Select(x => _mph.GetTaskUID(x)));
            }

            if (stopUIDs == null || stopUIDs.Count == 0) return ret;

            GetDependencyUIDsRecursive(start.PointTask, depDir, stopUIDs, end, ret);

            return ret;
        }

        private void GetDependencyUIDsRecursive(Task t, MSPDependencyDirection depDir, HashSet<int> stopUIDs, ConnectingPathPoint endT, Dictionary<int, ConnectingPathTaskInfo> depInfo)
        {
            if (t == null || stopUIDs == null || endT == null || depInfo == null) return;
            var tUID = _mph.GetTaskUID(t);
            // Reaching the end task stops the walk there, so nothing beyond it is reached through
            // it.
            if (tUID == endT.UniqueID) return;

            var dependencies = (depDir == MSPDependencyDirection.Predecessor) ? t.PredecessorDependencies(_mph) : t.SuccessorDependencies(_mph);
            if (dependencies.Length == 0) return;
            var app = t.GetApplication();

            foreach (var dep in dependencies)
            {
                var internalTask = (depDir == MSPDependencyDirection.Predecessor) ? dep.From : dep.To;
                var internalUID = _mph.GetTaskUID(internalTask);

                // Tasks already collected and stop tasks are skipped, so each task keeps the first
                // link that reached it.
                if (depInfo.ContainsKey(internalUID) || stopUIDs.Contains(internalUID)) continue;

                // In the predecessor direction a task qualifies only if it finishes no earlier
                // than the end point's start minus its duration, on the end point's calendar.
                var t1Start = (depDir == MSPDependencyDirection.Predecessor) ? endT.Start : internalTask.ScheduledFinish;
                var t2Finish = (depDir == MSPDependencyDirection.Predecessor) ? internalTask.ScheduledFinish : internalTask.ScheduledStart;
                var dependencyDate = (depDir == MSPDependencyDirection.Predecessor) ? app.DateSubtract(t1Start, endT.Duration, endT.Calendar) : app.DateAdd(t1Start, endT.Duration, endT.Calendar);

                var doesTaskQualify = false;
                if ((depDir == MSPDependencyDirection.Predecessor && t2Finish >= dependencyDate)
                    || (depDir == MSPDependencyDirection.Successor && t2Finish <= dependencyDate))
                {
                    doesTaskQualify = true;
                }

                if (!doesTaskQualify) continue;

                var depInfoObj = new ConnectingPathTaskInfo()
                {
                    UniqueID = internalUID,
                    Dependency = dep,
                    PathTask = internalTask
                };

                depInfo.Add(internalUID, depInfoObj);

                GetDependencyUIDsRecursive(internalTask, depDir, stopUIDs, endT, depInfo);
            }

            return;
        }

        /// <summary>
        /// Walks one direction from start and returns every qualifying task reached, keyed by UID.
        /// Start is included as the root.
        /// </summary>
        public Dictionary<int, ConnectingPathTask> GetForwardOrBackwardPass(ConnectingPathPoint start, MSPDependencyDirection depDir, ConnectingPathPoint end)
        {
            var ret = new Dictionary<int, ConnectingPathTask>();

            // The two endpoints must have links facing each other; otherwise the empty result
            // makes GetConnectingPath return null.
            if (depDir == MSPDependencyDirection.Predecessor && (string.IsNullOrWhiteSpace(start.PointTask.Predecessors) || string.IsNullOrWhiteSpace(end.PointTask.Successors))) return ret;
            if (depDir == MSPDependencyDirection.Successor && (string.IsNullOrWhiteSpace(start.PointTask.Successors) || string.IsNullOrWhiteSpace(end.PointTask.Predecessors))) return ret;

            // The stop set holds the tasks one step past the bound in the walk direction: its
            // successors when walking forward, its predecessors when walking back. These tasks are
            // never added or expanded.
            var stopUIDs = new HashSet<int>();
            foreach (var dep in end.PointTask.TaskDependencies.ToArray())
            {
                var fromUID = _mph.GetTaskUID(dep.From);
                var toUID = _mph.GetTaskUID(dep.To);

                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    if (toUID == end.UniqueID) stopUIDs.Add(fromUID);
                }
                else
                {
                    if (fromUID == end.UniqueID) stopUIDs.Add(toUID);
                }
            }

            // The root is added before recursing, so links leading back to it are skipped.
            var cpt = ConnectingPathTask.FromMSPTask(start.PointTask, start.UniqueID);
            ret.Add(start.UniqueID, cpt);

            GetForwardOrBackwardPassRecursive(cpt, depDir, stopUIDs, end, ret, start.PointTask.GetApplication());

            return ret;
        }

        private void GetForwardOrBackwardPassRecursive(ConnectingPathTask cpt, MSPDependencyDirection depDir, HashSet<int> stopUIDs, ConnectingPathPoint endCpt, Dictionary<int, ConnectingPathTask> depInfo, Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            if (cpt == null || stopUIDs == null || endCpt == null || depInfo == null) return;
            // The bound task can be added but is never expanded.
            if (cpt.UniqueID == endCpt.UniqueID) return;

            var dependencies = cpt.PathTask.TaskDependencies.ToArray();

            foreach (var dep in dependencies)
            {
                DependencyPathHelper.GetDependencyTasks(dep, depDir, _mph, out var thisTask, out var nextTask);
                var nextTaskUID = _mph.GetTaskUID(nextTask);

                if (depInfo.ContainsKey(nextTaskUID) || stopUIDs.Contains(nextTaskUID)) continue;

                // Date window: walking forward, the next task must start no later than the bound's
                // finish plus the bound's duration on its calendar. Walking back, it must finish
                // no earlier than the bound's start minus that duration. For example, with a bound
                // duration of 960 minutes on an eight-hour calendar, tasks starting more than two
                // working days after the bound finishes are pruned.
                var t1Start = depDir == MSPDependencyDirection.Predecessor ? endCpt.Start : endCpt.Finish;
                var t2 = depDir == MSPDependencyDirection.Predecessor ? nextTask.ScheduledFinish : nextTask.ScheduledStart;
                var date = depDir == MSPDependencyDirection.Predecessor ? prjApp.DateSubtract(t1Start, endCpt.Duration, endCpt.Calendar) : prjApp.DateAdd(t1Start, endCpt.Duration, endCpt.Calendar);
                var doesTaskQualify = false;
                if ((depDir == MSPDependencyDirection.Predecessor && t2 >= date) || (depDir == MSPDependencyDirection.Successor && t2 <= date)) doesTaskQualify = true;

                if (!doesTaskQualify) continue;

                var depInfoObj = ConnectingPathTask.FromMSPTask(nextTask, nextTaskUID);
                // Tasks are recorded when first found, depth-first, and are never visited again.
                depInfo.Add(nextTaskUID, depInfoObj);
                GetForwardOrBackwardPassRecursive(depInfoObj, depDir, stopUIDs, endCpt, depInfo, prjApp);
            }

            return;
        }

        private void SetTraceLogValues(ConnectingPath cp)
        {
            if (cp == null) return;
            // The base label has the form "12 - to - 40", built from the start and end UIDs.
            var logVal = $"{cp.Start.UniqueID} - to - {cp.End.UniqueID}";
            if (_settings != null && _settings.SeparateParallelPaths)
            {
                // Example: S links to A (slack 0) and to B (slack 10), and both link to E. S, A
                // and E get (1). Returning from E raises the counter to 2, and returning from A
                // raises it to 3, so B gets (3). The regrouping below then renumbers B to (2).
                int path = 1;
                SetTraceLogValuesRecursive(cp.PathTasks[0], logVal, new HashSet<int>(), ref path);

                // Every task not labelled on the first branch is regrouped, with numbering
                // starting at 2.
                var pts = cp.PathTasks.Where(pt => !pt.TraceLog.Contains(logVal + " (1)"));
                OrderConnectingPathParallelPaths(pts, logVal, " ", 2);
            }
            else
            {
                cp.PathTasks.ForEach(x => x.TraceLog = logVal);
            }
        }

        /// <summary>
        /// Groups the tasks by their current label. The largest group takes startingNum, the next
        /// takes startingNum+1, and so on. Groups of equal size keep the order in which they first
        /// appear, since GroupBy keeps that order and OrderByDescending is stable.
        /// </summary>
        private void OrderConnectingPathParallelPaths(IEnumerable<IPathTask> pts, string logValue, string space, int startingNum = 1)
        {
            var groups = pts.GroupBy(item => item.TraceLog)
                .OrderByDescending(group => group.Count());

            var curPath = startingNum;
            foreach (var group in groups)
            {
                foreach (var item in group)
                {
                    item.TraceLog = $"{logValue}{space}({curPath})";
                }
                curPath++;
            }
        }

        /// <summary>
        /// Depth-first labelling: each unvisited task gets the current branch number, and the
        /// number rises after each child walk returns. So only the first chain from the root keeps
        /// (1), and the later numbers can skip values until they are regrouped.
        /// </summary>
        private void SetTraceLogValuesRecursive(ConnectingPathTask cpt, string logVal, HashSet<int> uidsAlreadyLogged, ref int pathNum)
        {
            if (uidsAlreadyLogged.Contains(cpt.UniqueID)) return;
            cpt.TraceLog = $"{logVal} ({pathNum})";
            uidsAlreadyLogged.Add(cpt.UniqueID);
            foreach (var fwdCpd in cpt.ForwardDependencies
                .OrderBy(cpd => cpd.DrivingSlack)
                .ThenBy(cpd =>
                {
                    // Among links with equal slack, the one whose next task has the cheaper
                    // outgoing link goes first. A task with no forward links scores int.MaxValue
                    // and goes last.
                    var lowestDrivingSlack = int.MaxValue;
                    if (cpd.To.ForwardDependencies.Count > 0)
                    {
                        lowestDrivingSlack = cpd.To.ForwardDependencies.Min(fd => fd.DrivingSlack);
                    }

                    return lowestDrivingSlack;
                })
                .ToList())
            {
                SetTraceLogValuesRecursive(fwdCpd.To, logVal, uidsAlreadyLogged, ref pathNum);
                pathNum++;
            }
        }
    }
}
