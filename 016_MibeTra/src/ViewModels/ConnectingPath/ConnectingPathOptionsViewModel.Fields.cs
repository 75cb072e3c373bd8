/*
 * Holds the fields selected for driving slack from the start task and to the end task.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathOptionsViewModel
    {
        private IMSPField _selectedDrivingSlackFromStartTaskField;
        private IMSPField _selectedDrivingSlackToEndTaskField;
    }
}
