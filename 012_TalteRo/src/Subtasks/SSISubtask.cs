/*
 * Bindable row model for one subtask. Every setter goes through SetProperty, which raises
 * PropertyChanged only when the new value differs from the stored one. Start and Finish are held
 * as text, and IdString is a separate value, not derived from Id. IsChecked starts true while
 * every other field starts at its type default.
 */
using MSProjectUtilities;
using Prism.Mvvm;

namespace TalteRo.Subtasks
{
    public class SSISubtask : BindableBase
    {

        private int _id;
        public int Id
        {
            get { return _id; }
            set { SetProperty(ref _id, value); }
        }
        /// <summary>
        /// Not computed from Id; callers must keep the two in step themselves.
        /// </summary>
        private string _idString;
        public string IdString
        {
            get
            {
                return _idString;
            }
            set { SetProperty(ref _idString, value); }
        }
        private string _description;
        public string Description
        {
            get { return _description; }
            set { SetProperty(ref _description, value); }
        }
        private double _weight;
        public double Weight
        {
            get { return _weight; }
            set { SetProperty(ref _weight, value); }
        }
        private FlagValue _isComplete;
        public FlagValue IsComplete
        {
            get { return _isComplete; }
            set
            {
                SetProperty(ref _isComplete, value);
            }
        }
        /// <summary>
        /// New subtasks start checked.
        /// </summary>
        private bool _isChecked = true;
        public bool IsChecked
        {
            get { return _isChecked; }
            set
            {
                SetProperty(ref _isChecked, value);
            }
        }
        private string _start;
        /// <summary>
        /// Kept as a string, so no date parsing or validation happens here.
        /// </summary>
        public string Start
        {
            get { return _start; }
            set { SetProperty(ref _start, value); }
        }
        private string _finish;
        public string Finish
        {
            get { return _finish; }
            set { SetProperty(ref _finish, value); }
        }
    }
}
