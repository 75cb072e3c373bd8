/*
 * Holds the switches that decide which kinds of change on an existing task are accepted on import:
 * changes to the task itself, and changed or deleted dependencies and assignments, each with its
 * own group switch. Every property goes through the base SetProperty, and a new instance starts
 * with every switch enabled.
 */
namespace TalteRo.ChangeTracking
{
    public class ChangedTaskImportSettings : TrackedTaskImportSettingsBase
    {
        private bool _acceptChangedTasks;
        public bool AcceptChangedTasks
        {
            get => _acceptChangedTasks;
            set => SetProperty(ref _acceptChangedTasks, value);
        }
        private bool _acceptDependencyChanges;
        public bool AcceptDependencyChanges
        {
            get => _acceptDependencyChanges;
            set => SetProperty(ref _acceptDependencyChanges, value);
        }
        private bool _acceptChangedDependencies;
        public bool AcceptChangedDependencies
        {
            get => _acceptChangedDependencies;
            set => SetProperty(ref _acceptChangedDependencies, value);
        }
        private bool _acceptDeletedDependencies;
        public bool AcceptDeletedDependencies
        {
            get => _acceptDeletedDependencies;
            set => SetProperty(ref _acceptDeletedDependencies, value);
        }
        private bool _acceptAssignmentChanges;
        public bool AcceptAssignmentChanges
        {
            get => _acceptAssignmentChanges;
            set => SetProperty(ref _acceptAssignmentChanges, value);
        }
        private bool _acceptChangedAssignments;
        public bool AcceptChangedAssignments
        {
            get => _acceptChangedAssignments;
            set => SetProperty(ref _acceptChangedAssignments, value);
        }
        private bool _acceptDeletedAssignments;
        public bool AcceptDeletedAssignments
        {
            get => _acceptDeletedAssignments;
            set => SetProperty(ref _acceptDeletedAssignments, value);
        }

        /// <summary>
        /// Every flag starts true, including AcceptAddedAssignments, which is inherited from the
        /// base class, so a fresh instance accepts every category until a switch is cleared.
        /// </summary>
        public ChangedTaskImportSettings()
        {
            AcceptChangedTasks = true;
            AcceptDependencyChanges = true;
            AcceptChangedDependencies = true;
            AcceptDeletedDependencies = true;
            AcceptAssignmentChanges = true;
            AcceptChangedAssignments = true;
            AcceptDeletedAssignments = true;
            AcceptAddedAssignments = true;

        }
    }
}
