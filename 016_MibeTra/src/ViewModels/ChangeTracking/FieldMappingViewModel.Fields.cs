/*
 * Holds the full field set, the source and target field lists, and the field picked from each.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using MSProjectUtilities.Fields;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class FieldMappingViewModel
    {
        private IEnumerable<IMSPField> _fields;
        private IMSPField _mapFromField;
        private ObservableCollection<IMSPField> _mapFromFields;
        private IMSPField _mapToField;
        private ObservableCollection<IMSPField> _mapToFields;
    }
}
