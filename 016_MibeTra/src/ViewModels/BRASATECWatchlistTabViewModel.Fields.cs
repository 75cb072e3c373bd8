/*
 * Holds the watchlist tab view model's state: the watchlist tool and current watchlist, the
 * selected item with a go-to command, and the date fields offered for the initial date with the
 * current and last selection.
 */
using System.Collections.ObjectModel;
using System.Windows.Controls;
using TalteRo.Statusing.Watchlist;
using MSProjectUtilities.Fields;
using MSProjectUtilities;
using Prism.Events;
using Prism.Commands;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistTabViewModel
    {
        private SingularWatchlist _currentWatchlist;
        private IEventAggregator _eventAggregator;
        private DelegateCommand _gotoWatchItemCommand;
        private IMSPField _lastSelectedInitialDateField;
        private ObservableCollection<IMSPField> _selectableDateFields;
        private IMSPField _selectedInitialDateField;
        private DelegateCommand<SelectionChangedEventArgs> _selectedInitialDateFieldChangedCommand;
        private WatchlistItem _selectedWatchlistItem;
        private IWatchlistTool _watchlister;
    }
}
