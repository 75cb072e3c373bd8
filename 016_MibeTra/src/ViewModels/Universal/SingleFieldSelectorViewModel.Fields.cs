/*
 * Holds SingleFieldSelectorViewModel's list of selectable fields and the selected one.
 */
using MSProjectUtilities.Fields;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels.Universal
{
    public partial class SingleFieldSelectorViewModel
    {
        private ObservableCollection<IMSPField> _selectableFields;
        private IMSPField _selectedField;
    }
}
