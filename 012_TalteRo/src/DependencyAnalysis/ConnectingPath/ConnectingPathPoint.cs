/*
 * A start or end point of a connecting path, holding a snapshot of its task's calendar, scheduled
 * duration, start and finish.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;


namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathPoint : PathFocusPoint
    {
        public Calendar Calendar { get; set; }
        public int Duration { get; set; }
        public DateTime Start { get; set; }
        public DateTime Finish { get; set; }

        public override string ToString()
        {
            if (PointTask == null)
            {
                return base.ToString();
            }
            return PointTask.Name;
        }

        /// <summary>
        /// Drops the calendar reference before the base disposal runs.
        /// </summary>
        public override void Dispose()
        {
            Calendar = null;
            base.Dispose();
        }

        /// <summary>
        /// Values are read from the task once here, so later schedule changes in the project are
        /// not reflected in this point.
        /// </summary>
        public static ConnectingPathPoint FromTask(Task t, int uid)
        {
            var cpp = new ConnectingPathPoint
            {
                UniqueID = uid,
                PointTask = t,
                Calendar = t.TaskCalendar(),
                Duration = t.ScheduledDuration,
                Start = t.ScheduledStart,
                Finish = t.ScheduledFinish
            };
            return cpp;
        }
    }
}
