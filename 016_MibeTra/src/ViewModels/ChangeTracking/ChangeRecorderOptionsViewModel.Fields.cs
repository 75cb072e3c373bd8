/*
 * Holds whether task, dependency and assignment changes are recorded.
 */
namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class ChangeRecorderOptionsViewModel
    {
        private bool _recordAssignmentChanges;
        private bool _recordDependencyChanges;
        private bool _recordTaskChanges;
    }
}
