/*
 * Holds the fields offered and the one currently selected.
 */
using System.Collections.ObjectModel;
using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class IgnorableFieldSelectionViewModel
    {
        private ObservableCollection<IMSPField> _fields;
        private IMSPField _selectedField;
    }
}
