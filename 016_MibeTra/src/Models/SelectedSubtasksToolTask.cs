/*
 * Wraps a Microsoft Project task as a bindable row for the subtasks tool, with start and finish as
 * display text. Rows are created through fromTask, which assigns Task and copies its values.
 * RefreshProperties copies the values again after the task changes. Both paths share
 * SetProperties, which throws if the row or its task is null.
 */
using Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;
using MSProjectUtilities;
using Prism.Mvvm;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using System;
using System.Threading.Tasks;

namespace MibeTra.Models
{
    public class SelectedSubtasksToolTask: SelectedTaskPaneTaskBase, IStrikeable
    {
        private string _start;
        public string Start
        {
            get
            {
                return _start;
            }
            set
            {
                SetProperty(ref _start, value);
            }
        }


        private string _finish;
        public string Finish
        {
            get
            {
                return _finish;
            }
            set
            {
                SetProperty(ref _finish, value);
            }
        }

        /// <summary>
        /// Re-reads every displayed value from the current Task, raising change notifications for
        /// values that differ.
        /// </summary>
        public void RefreshProperties()
        {
            SetProperties(this);
        }

        /// <summary>
        /// Unlike the dependency tracer row, this uses scheduled duration and the duration-text
        /// field, and start and finish come from the scheduled fields.
        /// </summary>
        private static void SetProperties(SelectedSubtasksToolTask obj)
        {
            if(obj == null || obj.Task == null)
            {
                throw new NullReferenceException();
            }
            obj.Name = obj.Task.Name;
            obj.DurationMinutes = obj.Task.ScheduledDuration;
            obj.DurationString = obj.Task.GetField(PjField.pjTaskDurationText);
            obj.PercentCompleteNum = obj.Task.PercentComplete;
            obj.PercentComplete = obj.Task.GetField(PjField.pjTaskPercentComplete);
            obj.UniqueID = obj.Task.UniqueID.ToString();
            obj.Finish = obj.Task.GetField(PjField.pjTaskScheduledFinish);
            obj.Start = obj.Task.GetField(PjField.pjTaskScheduledStart);

            obj.Strike = !obj.Task.IsActive();
        }

        /// <summary>
        /// Task has only a protected setter, so this factory is the way to attach a task from
        /// outside and populate the row.
        /// </summary>
        public static SelectedSubtasksToolTask fromTask(Task t)
        {
            SelectedSubtasksToolTask retval = new SelectedSubtasksToolTask()
            {
                Task = t
            };
            SetProperties(retval);
            return retval;
        }
    }
}
