/*
 * Base for a task on a dependency path, keeping a reference to a Project task together with copies
 * of its scheduled start, finish, duration and project. Either SetTaskProperties overload
 * refreshes those copies. The overload that takes a task also replaces PathTask. Both do nothing
 * when the task they would use is null.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;

namespace TalteRo.DependencyAnalysis
{
    public abstract class PathTaskBase<TTask> : BindableBase, IPathTask, IDisposable
        where TTask : IPathTask
    {
        protected bool _disposed = false;

        public string TraceLog { get; set; }
        public int UniqueID { get; set; }
        public Task PathTask { get; set; }
        public DateTime Start { get; set; }
        public DateTime Finish { get; set; }
        public int Duration { get; set; }
        public string Project { get; set; }
        public IDependencyPath<TTask> Parent { get; set; }

        public void SetTaskProperties()
        {
            if (PathTask == null)
            {
                return;
            }

            SetTaskScheduleData(PathTask);
        }

        public void SetTaskProperties(Task t)
        {
            if (t == null)
            {
                return;
            }

            PathTask = t;
            SetTaskScheduleData(t);
        }

        /// <summary>
        /// Takes a snapshot of the values; later edits to the task show only after
        /// SetTaskProperties runs again.
        /// </summary>
        private void SetTaskScheduleData(Task t)
        {
            Start = t.ScheduledStart;
            Finish = t.ScheduledFinish;
            Duration = t.ScheduledDuration;
            Project = t.Project;
        }

        /// <summary>
        /// Uses the task's own UniqueID, not the UniqueID property, giving text such as "42 -
        /// Design". Without a task it falls back to the base ToString.
        /// </summary>
        public override string ToString()
        {
            if (PathTask != null)
            {
                return string.Format("{0} - {1}", PathTask.UniqueID, PathTask.Name);
            }
            else
            {
                return base.ToString();
            }
        }

        /// <summary>
        /// Returns early when _disposed is already true; otherwise it only drops the task
        /// reference.
        /// </summary>
        public virtual void Dispose()
        {
            if (_disposed)
                return;

            PathTask = null;
        }
    } // end of class PathTaskBase
} // end of namespace TalteRo.DependencyAnalysis
