/*
 * Holds bindable switches for which kinds of tracked-task change an import accepts: added
 * dependencies, added assignments and changed fields. Every setter goes through Prism's
 * SetProperty, which stores the value and raises PropertyChanged only when it differs.
 */
using Prism.Mvvm;

namespace TalteRo.ChangeTracking
{
    public class TrackedTaskImportSettingsBase : BindableBase
    {
        private bool _acceptAddedDependencies;
        public bool AcceptAddedDependencies { get { return _acceptAddedDependencies; }
            set { SetProperty(ref _acceptAddedDependencies, value); } }

        private bool _acceptAddedAssignments;
        public bool AcceptAddedAssignments { get { return _acceptAddedAssignments; }
            set { SetProperty(ref _acceptAddedAssignments, value); } }

        private bool _acceptChangedFields;
        public bool AcceptChangedFields { get { return _acceptChangedFields; }
            set { SetProperty(ref _acceptChangedFields, value); } }

        /// <summary>
        /// All three switches start as true, so every kind of change is accepted until a setter
        /// turns one off.
        /// </summary>
        public TrackedTaskImportSettingsBase() : base()
        {
            AcceptAddedDependencies = true;
            AcceptAddedAssignments = true;
            AcceptChangedFields = true;
        }
    }
}
