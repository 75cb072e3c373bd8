/*
 * A task on a connecting path, with lists of its backward and forward path dependencies and the
 * driving slack in minutes measured from the path's start task and to its end task.
 */
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathTask : PathTaskBase<ConnectingPathTask>
    {
        public List<ConnectingPathDependency> BackwardDependencies { get; private set; } =
            new List<ConnectingPathDependency>();
        public List<ConnectingPathDependency> ForwardDependencies { get; private set; } =
            new List<ConnectingPathDependency>();
        
        public int DrivingSlackMinutesToEndTask { get; set; }
        public int DrivingSlackMinutesFromStartTask { get; set; }
        public override string ToString()
        {
            return PathTask.Name;
        }

        /// <summary>
        /// Disposes every dependency in both lists and empties them before the base disposal.
        /// </summary>
        public override void Dispose()
        {
            BackwardDependencies.ForEach(d => d.Dispose());
            BackwardDependencies.Clear();

            ForwardDependencies.ForEach(d => d.Dispose());
            ForwardDependencies.Clear();
            base.Dispose();
        }

        /// <summary>
        /// Returns null for a null task; otherwise snapshots the task's scheduled start, finish and
        /// duration, and its project, at creation time.
        /// </summary>
        public static ConnectingPathTask FromMSPTask(Task t, int UniqueID)
        {
            if (t == null)
            {
                return null;
            }

            var ct = new ConnectingPathTask
            {
                PathTask = t,
                UniqueID = UniqueID,
                Start = t.ScheduledStart,
                Finish = t.ScheduledFinish,
                Duration = t.ScheduledDuration,
                Project = t.Project
            };
            return ct;
        }
    }
}
