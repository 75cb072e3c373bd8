using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using OfficeOpenXml.Attributes;
using CyraVik.Common.ProgressIndication;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.Toolbox
{
    public partial class RedundantLogicRemover
    {
        private readonly IProgressKeeper _pk;

        public RedundantLogicRemover(IMSPIntegratedProjectHelper mph, IProgressKeeper pk)
        {
            _mph = mph;
            _pk = pk;
        }

        /// <summary>
        /// For each task, this removes predecessor links that other logic already implies. It
        /// returns one row per link removed. Progress runs from 0 to the task count plus one.
        /// </summary>
        public List<RemovedRededundantDependencyModel> RemoveRedundantLogic(Project prj, Task[] tList)
        {
            _pk.Message = "Removing redundant logic...";
            _pk.Value = 0;
            _pk.Max = tList.Length + 1;

            var removedDependencies = new List<RemovedRededundantDependencyModel>();
            foreach (var t in tList)
            {
                _pk.IncrementProgressValue(1, "");

                if (!string.IsNullOrWhiteSpace(t.Predecessors))
                {
                    // The dependencies are copied to an array first, because unlinking changes the
                    // collection during the loop.
                    var deps = t.TaskDependencies.ToArray();

                    var taskUID = _mph.GetTaskUID(t);

                    var predUIDDepsDictionary = new Dictionary<int, TaskDependency>();

                    foreach (var d in deps)
                    {
                        //**CHECK TO MAKE SURE ISN'T SELF-LOOP**
                        var possiblePredUID = _mph.GetTaskUID(d.From);
                        // A self-link is left out, so it can never be judged redundant.
                        if (possiblePredUID != taskUID)
                        {
                            // Add throws if two links share a predecessor UID.
                            predUIDDepsDictionary.Add(possiblePredUID, d);
                        }
                    }

                    //If there is only one predecessor - pass
                    //(No need to remove dependencies)
                    if (predUIDDepsDictionary.Count != 1)
                    {
                        var predUIDs = predUIDDepsDictionary.Keys;

                        foreach (var predUID in predUIDs)
                        {
                            var predTask = prj.Tasks.UniqueID[predUID];

                            //If the dependency can't be removed without losing dependencies, pass.
                            if (CheckIfDependencyCouldBeRemoved(taskUID, predUID, predTask, predUIDDepsDictionary))
                            {
                                //Is the task redundant
                                //NOTE: The function "IsDependencyRedundant" looks
                                //at all dependencies that would then be entered (repeated)
                                //if that predecessor was removed.
                                //E.g. If the predecessor being looked at is redundant and doesn't have a driving slack of 0 - it will return true (i.e. the predecessor is redundant).
                                if (IsDependencyRedundant(predTask, predUID, t, taskUID, predUIDDepsDictionary))
                                {
                                    //Remove the predecessor if it's demonstrated to be redundant
                                    t.UnlinkPredecessors(predTask);

                                    removedDependencies.Add(new RemovedRededundantDependencyModel()
                                    {
                                        RemovedDependencyName = predTask.Name,
                                        RemovedDependencyUID = predUID,
                                        FromTaskName = t.Name,
                                        FromTaskUID = taskUID
                                    });
                                }
                            }

                        }
                    }
                }
            }

            _pk.IncrementProgressValue(1, "");
            _pk.Value = _pk.Max;

            return removedDependencies;
        }

        /// <summary>
        /// A link is only a candidate when the predecessor drives some other task through at least
        /// one FS or FF link and the link has non-zero driving slack.
        /// </summary>
        private bool CheckIfDependencyCouldBeRemoved(int taskUID, int predUID, Task predTask, Dictionary<int, TaskDependency> predDepsDictionary)
        {
            var predSuccDeps = new List<TaskDependency>();

            foreach (var d in predTask.TaskDependencies.ToArray())
            {
                var succUID = _mph.GetTaskUID(d.To);
                // Links that point back to the predecessor itself or to the task under test are
                // not counted as alternative successors.
                if (succUID != predUID && succUID != taskUID)
                {
                    predSuccDeps.Add(d);
                }
            }

            //If there aren't any other successor dependencies, then this dependency can't be removed
            if (predSuccDeps.Count == 0)
            {
                return false;
            }
            //If there are other successor dependencies, that aren't FS and FF, then this dependency can't be removed
            //(We only want automatic removal with regards to FS and FF dependencies - because they are usually the easiest to demonstrate as being redundant)
            else if (!predSuccDeps.Any(d => d.Type == PjTaskLinkType.pjFinishToStart || d.Type == PjTaskLinkType.pjFinishToFinish))
            {
                return false;
            }

            //If the driving slack is 0, then the predecessor is not redundant. We can move to the next one.
            else if (predDepsDictionary[predUID].DrivingSlack(false) == 0)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// The successors of the end task are seeded as visited, so the search never accepts a
        /// route that runs through them.
        /// </summary>
        private bool IsDependencyRedundant(Task depTask, int depTaskUID, Task endTask, int endTaskUID, Dictionary<int, TaskDependency> predDepsDictionary)
        {
            var alreadyLookedAtTasksUIDs = new HashSet<int>();

            //We need to see if the logic is redundant in a general sense:
            //If all of the successors to the end task are started after the
            //end point of confirmed dependency task...we can know that the
            //logic is redundant.
            var endSuccs = endTask.TaskDependencies.ToArray();
            foreach (var d in endSuccs)
            {
                var taskUID = _mph.GetTaskUID(d.To);
                if (taskUID != endTaskUID)
                {
                    alreadyLookedAtTasksUIDs.Add(taskUID);
                }
            }
            // Only successors starting on or before the end task's finish are followed. The date
            // is passed by ref but never changes.
            DateTime dateLimit = endTask.Finish;
            return IsDependencyRedundantRecursive(depTask, depTaskUID, ref dateLimit, alreadyLookedAtTasksUIDs, predDepsDictionary);
        }

        /// <summary>
        /// This is a depth-first search from the predecessor. It succeeds when it reaches another
        /// predecessor of the end task. Visited UIDs prevent cycles and repeated work.
        /// </summary>
        private bool IsDependencyRedundantRecursive(Task depTask, int depTaskUID, ref DateTime dateLimit, HashSet<int> alreadyLookedAtUIDs, Dictionary<int, TaskDependency> predDepsDictionary)
        {
            var currTaskDeps = depTask.TaskDependencies.ToArray();
            foreach (var dep in currTaskDeps)
            {
                var currTask = dep.To;
                var currTaskUID = _mph.GetTaskUID(currTask);

                //Don't check the task that is being investigated for redundancy
                if (currTaskUID != depTaskUID)
                {
                    //If the current successor start is past the start of the confirmed dependency task, then we can continue:
                    //as this doesn't affect the overall logic
                    if (!(currTask.ScheduledStart > dateLimit))
                    {
                        //If we haven't already looked at this task's successors - look
                        if (!alreadyLookedAtUIDs.Contains(currTaskUID))
                        {
                            //If this successor was driven by a dependency that needed to be investigated for redundacy, we can exit this loop: we know that it is redundant
                            if (predDepsDictionary.ContainsKey(currTaskUID))
                            {
                                //Exits the method
                                return true;
                            }
                            else
                            {
                                // The task is marked before recursing, so a cycle in the links
                                // cannot recurse forever.
                                alreadyLookedAtUIDs.Add(currTaskUID);
                                //Exits the dependency investigation loop
                                if (IsDependencyRedundantRecursive(dep.To, currTaskUID, ref dateLimit, alreadyLookedAtUIDs, predDepsDictionary))
                                {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }

            return false;
        }
    }

    /// <summary>
    /// Export row. The EPPlus attributes set the column headers.
    /// </summary>
    public class RemovedRededundantDependencyModel
    {
        [EpplusTableColumn(Header = "Removed Dependency UID")]
        public int RemovedDependencyUID { get; set; }

        [EpplusTableColumn(Header = "Removed Dependency Name")]
        public string RemovedDependencyName { get; set; }

        [EpplusTableColumn(Header = "From Task UID")]
        public int FromTaskUID { get; set; }

        [EpplusTableColumn(Header = "From Task Name")]
        public string FromTaskName { get; set; }
    }
}
