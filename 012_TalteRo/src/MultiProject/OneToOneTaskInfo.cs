/*
 * Takes a snapshot of a Microsoft Project task's schedule and progress values and writes them onto
 * another task. FromTask reads a source task into a new object tagged with the given PUID.
 * SetToTask then applies the stored values to a target task.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using System;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class OneToOneTaskInfo
    {
        public string PUID { get; set; }
        public int DurationMinutes { get; set; }
        public DateTime ForecastStart { get; set; }
        public DateTime ForecastFinish { get; set; }
        public DateTime? ActualStart { get; set; }
        public DateTime? ActualFinish { get; set; }
        public int PercentComplete { get; set; }
        public int PhysicalPercentComplete { get; set; }
        public int RemainingWorkMinutes { get; set; }
        public PjConstraint ConstraintType { get; set; }
        public DateTime? ConstraintDate { get; set; }

        public void SetToTask(Microsoft.Office.Interop.MSProject.Task t)
        {
            // A task with an actual finish gets only its actual start and finish. Physical percent
            // complete, duration and remaining work are not written in that case.
            if (ActualFinish != null)
            {
                t.ActualStart = ActualStart;
                t.ActualFinish = ActualFinish;
                return;
            }
            if (ActualStart != null)
                t.ActualStart = ActualStart;
            t.PhysicalPercentComplete = PhysicalPercentComplete;

            // The task's fixed type is saved and switched to fixed duration while Duration and
            // RemainingWork are written. The saved type is then restored, so the target keeps its
            // own type.
            var fix = t.Type;
            t.Type = PjTaskFixedType.pjFixedDuration;

            t.Duration = DurationMinutes;
            t.RemainingWork = RemainingWorkMinutes;

            t.Type = fix;
        }

        public static OneToOneTaskInfo FromTask(Microsoft.Office.Interop.MSProject.Task t, string puid)
        {
            var oneToOneTaskInfo = new OneToOneTaskInfo() { PUID = puid };
            // Project returns duration and remaining work as numbers of minutes, and the int casts
            // drop any fraction.
            oneToOneTaskInfo.DurationMinutes = (int)t.Duration;
            oneToOneTaskInfo.ForecastStart = t.Start;
            oneToOneTaskInfo.ForecastFinish = t.Finish;
            oneToOneTaskInfo.PercentComplete = (int)t.PercentComplete;
            oneToOneTaskInfo.PhysicalPercentComplete = (int)t.PhysicalPercentComplete;
            oneToOneTaskInfo.RemainingWorkMinutes = (int)t.RemainingWork;
            oneToOneTaskInfo.ConstraintType = (PjConstraint)t.ConstraintType;

            // The actual dates stay null unless the task has them, and SetToTask tests those nulls
            // to decide what to write. The constraint date also stays null when it is unset.
            if (t.HasActualStart())
                oneToOneTaskInfo.ActualStart = t.ActualStart;
            if (t.HasActualFinish())
                oneToOneTaskInfo.ActualFinish = t.ActualFinish;
            if (t.HasDate(PjField.pjTaskConstraintDate))
                oneToOneTaskInfo.ConstraintDate = t.ConstraintDate;

            return oneToOneTaskInfo;
        }
    }
}
