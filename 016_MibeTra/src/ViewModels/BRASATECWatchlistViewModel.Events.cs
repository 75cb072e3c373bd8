/*
 * Adds picked tasks to the current watchlist, and attaches or detaches listeners for project
 * closing, active project changes and the view model's own property changes.
 */
using System.Linq;
using TalteRo.Statusing.Watchlist;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistViewModel
    {
        /// <summary>
        /// Adds the tasks picked by the default watch selection to the current watchlist, skipping tasks it already holds.
        /// </summary>
        private void ExecuteAddWatchCommand()
        {
            var comparer = new WatchlistItemComparer();
            // Distinct drops repeats among the picks and Except drops items already watched, both
            // by the comparer; ToList finishes the lazy query, which reads Items, before the loop
            // adds to Items. Example: picks A, B, B with A already watched adds B once.
            var items = GetTasksToAddToWatch().Select(t => WatchlistItem.FromTask(t, CurrentWatchlist))
                .Distinct(comparer).Except(CurrentWatchlist.Items, comparer).ToList();
            foreach (var item in items)
                CurrentWatchlist.Items.Add(item);
        }

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            // Captured here so UnhookEvents detaches Change from this same project.
            _activePrj = _mspHelper.Application.ActiveProject;
            _prjEvents.ProjectBeforeClose += _prjEvents_ProjectBeforeClose;
            _activePrj.Change += _activePrj_Change;
            PropertyChanged += BRASATECWatchlistViewModel_PropertyChanged;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.ProjectBeforeClose -= _prjEvents_ProjectBeforeClose;
            _activePrj.Change -= _activePrj_Change;
            PropertyChanged -= BRASATECWatchlistViewModel_PropertyChanged;
            EventsHookedUp = false;
        }
    }
}
