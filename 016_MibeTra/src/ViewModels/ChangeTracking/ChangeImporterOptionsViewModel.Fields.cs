/*
 * Holds two field mapping page view models, one over assignment fields, one over task fields.
 */
using MSProjectUtilities.Fields;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class ChangeImporterOptionsViewModel
    {
        private FieldMappingPageViewModel<MSPAssignmentField> _assignmentFieldMappingVM;
        private FieldMappingPageViewModel<MSPField> _taskFieldMappingVM;
    }
}
