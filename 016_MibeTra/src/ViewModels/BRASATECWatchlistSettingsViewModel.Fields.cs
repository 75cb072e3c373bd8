/*
 * Holds the watchlist settings view model's state: the settings object, save and cancel commands,
 * the watchlist tool, the event aggregator, and the date fields offered along with the one
 * selected as initial date.
 */
using System.Collections.ObjectModel;
using TalteRo.Statusing.Watchlist;
using MSProjectUtilities.Fields;
using Prism.Events;
using MSProjectUtilities;
using Prism.Commands;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistSettingsViewModel
    {
        private WatchlistSettings _Settings;
        private DelegateCommand _cancelCommand;
        private IEventAggregator _eventAggregator;
        private DelegateCommand _saveSettingsCommand;
        private ObservableCollection<IMSPField> _selectableDateFields;
        private IMSPField _selectedInitialDateField;
        private IWatchlistTool _watchlister;
    }
}
