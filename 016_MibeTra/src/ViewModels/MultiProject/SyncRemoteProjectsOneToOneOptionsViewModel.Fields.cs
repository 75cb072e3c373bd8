/*
 * Holds the private state of SyncRemoteProjectsOneToOneOptionsViewModel: a list of text fields,
 * the selected one and an ISubprojectSynchronizer.
 */
using System.Collections.ObjectModel;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using TalteRo.MultiProject;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class SyncRemoteProjectsOneToOneOptionsViewModel
    {
        private IMSPField _selectedPUIDField;
        private ISubprojectSynchronizer _syncer;
        private ObservableCollection<IMSPField> _textFields;
    }
}
