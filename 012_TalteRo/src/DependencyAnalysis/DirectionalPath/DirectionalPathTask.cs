/*
 * A path task node that carries driving-slack offsets and drag minutes, and owns its child path
 * tasks and dependencies. Dispose disposes both lists before calling the base, and the _disposed
 * check makes repeat calls return at once.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System;
using System.Collections.Generic;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class DirectionalPathTask : PathTaskBase<DirectionalPathTask>, IPathTask, IDisposable
    {
        private int _dragMinutes;

        public int ConstraintDrivingSlackOffset { get; set; }
        public int LevelingDelayDrivingSlackOffset { get; set; }
        public int ConstraintIgnoredPathDrivingSlack { get; set; }
        public int LevelingDelayIgnoredPathDrivingSlack { get; set; }
        public int InactiveTaskDrivingSlackOffset { get; set; }
        public int PathDrivingSlack { get; set; }
        /// <summary>
        /// Only DragMinutes goes through SetProperty; the other values are plain auto-properties.
        /// </summary>
        public int DragMinutes { get { return _dragMinutes; } set { SetProperty(ref _dragMinutes, value); } }

        public override void Dispose()
        {
            if (_disposed)
            {
                return;
            }
            DependencyTasks.ForEach(x => x.Dispose());
            DependencyTasks.Clear();
            Dependencies.ForEach(x => x.Dispose());
            Dependencies.Clear();
            base.Dispose();
            _disposed = true;
        }

        public List<DirectionalPathTask> DependencyTasks { get; set; } = new List<DirectionalPathTask>();
        public List<DirectionalPathDependency> Dependencies { get; set; } = new List<DirectionalPathDependency>();
    }
}
