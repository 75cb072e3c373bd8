/*
 * Shared bindable state for task rows shown in the task pane. It holds the interop Task and the
 * values displayed for it: identity, name, duration, percent complete and a strike-through flag.
 * Each property raises PropertyChanged through SetProperty only when its value changes. Derived
 * rows fill these values from the task in their own ways.
 */
using Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;
using Prism.Mvvm;
using System.Threading.Tasks;

namespace MibeTra.Models
{
    public abstract class SelectedTaskPaneTaskBase: BindableBase
    {
        /// <summary>
        /// Only derived classes can set or clear this; other code reads it.
        /// </summary>
        public Task Task
        {
            get;
            protected set;
        }

        private string _uniqueID;
        public string UniqueID
        {
            get
            {
                return _uniqueID;
            }
            set
            {
                SetProperty(ref _uniqueID, value);
            }
        }

        private string _name;
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                SetProperty(ref _name, value);
            }
        }

        /// <summary>
        /// Numeric duration read from the task, kept beside DurationString, which is the task's
        /// formatted duration text.
        /// </summary>
        private int _durationMinutes;
        public int DurationMinutes
        {
            get
            {
                return _durationMinutes;
            }
            set
            {
                SetProperty(ref _durationMinutes, value);
            }
        }

        private string _durationString;
        public string DurationString
        {
            get
            {
                return _durationString;
            }
            set
            {
                SetProperty(ref _durationString, value);
            }
        }

        /// <summary>
        /// Percent complete as the task's display text, paired with PercentCompleteNum, the numeric
        /// value that edits are compared against.
        /// </summary>
        private string _percentComplete;
        public string PercentComplete
        {
            get
            {
                return _percentComplete;
            }
            set
            {
                SetProperty(ref _percentComplete, value);
            }
        }

        private short _percentCompleteNum;
        public short PercentCompleteNum
        {
            get
            {
                return _percentCompleteNum;
            }
            set
            {
                SetProperty(ref _percentCompleteNum, value);
            }
        }

        /// <summary>
        /// Set by derived rows to true when the task is not active, so the view can strike it
        /// through.
        /// </summary>
        private bool _strike;
        public bool Strike { get { return _strike; } set { SetProperty(ref _strike, value); } }
    }
}
