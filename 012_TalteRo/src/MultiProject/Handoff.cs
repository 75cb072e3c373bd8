using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System;
using System.Linq;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class Handoff : HandoffBase
    {
        /// <summary>
        /// The task from the <see cref="Project"/> that contains this object.
        /// </summary>
        [EpplusIgnore]
        public Microsoft.Office.Interop.MSProject.Task Task { get; set; }

        /// <summary>
        /// Exposes the scheduled start of this handoff <see cref="Task"/>.
        /// </summary>
        public DateTime Start { get => GetStart(); }
        /// <summary>
        /// Cached on first read of Start and never refreshed, so later rescheduling of the task is
        /// not seen by this object.
        /// </summary>
        private DateTime? _start;

        /// <summary>
        /// Exposes the scheduled finish of this handoff <see cref="Task"/>.
        /// </summary>
        public DateTime Finish { get => GetFinish(); }
        private DateTime? _finish;

        /// <summary>
        /// A blank constructor for this class.
        /// </summary>
        public Handoff() : base() { }

        /// <summary>
        /// Initialization constructor for this class.
        /// </summary>
        /// <param name="code">The text of the handoff code.</param>
        /// <param name="giver">Does the <see cref="Task"/> contain the Giver code?</param>
        /// <param name="receiver">Does the <see cref="Task"/> contain the Receiver code?</param>
        public Handoff(string code, bool giver, bool receiver, Microsoft.Office.Interop.MSProject.Task t) : base()
        {
            // Task must be set before Start or Finish is read, since both getters dereference it
            // on first access.
            HandoffCode = code;
            Giver = giver;
            Receiver = receiver;
            Task = t;
        }

        private DateTime GetFinish()
        {
            // Cached on first read; if the task's finish moves afterwards, Finish keeps returning
            // the old value.
            if (!_finish.HasValue)
                _finish = Task.ScheduledFinish;
            return _finish.Value;
        }

        private DateTime GetStart()
        {
            if (!_start.HasValue)
                _start = Task.ScheduledStart;
            return _start.Value;
        }
    }
}
