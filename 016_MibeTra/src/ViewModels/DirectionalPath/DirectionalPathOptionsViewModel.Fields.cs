/*
 * Holds the private state of DirectionalPathOptionsViewModel: observable lists of numeric choices,
 * a selected IMSPField and two flags.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathOptionsViewModel
    {
        /// <summary>
        /// Being observable, these lists notify bound controls when items are added or removed.
        /// </summary>
        private ObservableCollection<double> _drivingSlackToleranceValues;
        private bool _enableIgnoreOptions;
        private bool _isDependenciesGroupExpanded;
        private ObservableCollection<int> _nearPathCalculationNumbers;
        private ObservableCollection<int> _nearPathDrivingSlackAdderValues;
        private IMSPField _selectedDrivingSlackField;
    }
}
