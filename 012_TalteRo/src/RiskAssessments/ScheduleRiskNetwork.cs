/*
 * Holds the schedule-risk network's key events and tasks, each in a dictionary keyed by unique ID,
 * and orders the tasks so that each comes after its predecessors. The order counts each task's
 * backward dependencies, starts from tasks with none, and releases a successor once its count
 * reaches zero. If any task is left out, the order throws. ResetNetworkTasks calls Reset on every
 * network task.
 */
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// The key events and every incomplete task that precedes them, keyed by unique ID.
    /// </summary>
    public class ScheduleRiskNetwork
    {
        public Dictionary<int, KeyEventActivity> KeyEvents { get; } = new Dictionary<int, KeyEventActivity>();

        public Dictionary<int, ScheduleRiskNetworkTask> NetworkTasks { get; } = new Dictionary<int, ScheduleRiskNetworkTask>();

        /// <summary>
        /// Every task after all of its predecessors in the network (Kahn's order).
        /// </summary>
        public List<ScheduleRiskNetworkTask> GetTopologicallyOrderedNetwork()
        {
            // A task is queued only once as many predecessors have been dequeued as it has
            // backward dependencies. For example, a task with two starts at 2 and is queued when
            // the second one is processed.
            var waiting = NetworkTasks.Values.ToDictionary(t => t.UniqueID, t => t.BackwardDependencies.Count);
            var ready = new Queue<ScheduleRiskNetworkTask>(NetworkTasks.Values.Where(t => waiting[t.UniqueID] == 0));
            var ordered = new List<ScheduleRiskNetworkTask>(NetworkTasks.Count);

            while (ready.Count > 0)
            {
                var task = ready.Dequeue();
                ordered.Add(task);
                foreach (var successorUid in task.ForwardDependencies.Keys)
                {
                    // ContainsKey skips successor IDs that are not in NetworkTasks, so they are
                    // neither counted down nor added to the order.
                    if (waiting.ContainsKey(successorUid) && --waiting[successorUid] == 0)
                        ready.Enqueue(NetworkTasks[successorUid]);
                }
            }

            // Tasks in a cycle never reach zero. For example, with A before B and B before A, both
            // stay out, the counts differ, and the method throws.
            if (ordered.Count != NetworkTasks.Count)
                throw new RiskAnalysisNetworkException("The schedule logic of the analysed tasks contains a loop.");

            return ordered;
        }

        public void ResetNetworkTasks()
        {
            foreach (var task in NetworkTasks.Values)
                task.Reset();
        }
    }
}
