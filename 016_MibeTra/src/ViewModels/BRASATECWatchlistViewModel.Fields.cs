/*
 * Holds the watchlist view model's state: the project's watchlist collection and the current
 * watchlist, commands to add, clear, filter, refresh and open settings, the selected tab and the
 * tab's own view model.
 */
using Prism.Commands;
using Prism.Events;
using TalteRo.Statusing.Watchlist;
using System.Windows.Controls;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistViewModel
    {
        private DelegateCommand _addWatchCommand;
        private DelegateCommand _clearWatchCommand;
        private ProjectWatchlistCollection _currentProjectWatchlists;
        private SingularWatchlist _currentWatchlist;
        private IEventAggregator _eventAggregator;
        private DelegateCommand _filterForWatchlistCommand;
        private DelegateCommand _openSettingsDialogCommand;
        private DelegateCommand _refreshWatchCommand;
        private TabItem _selectedTab;
        private BRASATECWatchlistTabViewModel _tabVM;
        private TalteRo.Statusing.Watchlist.IWatchlistTool _watchlister;
    }
}
