/*
 * Holds the single switch for whether tasks recorded as added are accepted on import; it starts
 * enabled.
 */
namespace TalteRo.ChangeTracking
{
    public class AddedTaskImportSettings : TrackedTaskImportSettingsBase
    {
        private bool _acceptAddedTasks;
        public bool AcceptAddedTasks
        {
            get => _acceptAddedTasks;
            set => SetProperty(ref _acceptAddedTasks, value);
        }

        public AddedTaskImportSettings()
        {
            AcceptAddedTasks = true;
        }
    }
}
