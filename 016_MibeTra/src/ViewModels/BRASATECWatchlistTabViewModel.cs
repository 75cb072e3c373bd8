/*
 * Drives a watchlist tab where the user picks which date field supplies the current watchlist's
 * initial dates and can jump to a watched task. The watchlist arrives through the
 * `CurrentWatchlistChanged` event. `OnCurrentWatchlistPassed` syncs the selection to it and
 * listens for its own field changes. `SelectedInitialDateField` is set in three ways: by the user,
 * with the handler attached, which goes through `ResetWatchlistDates`; by mirroring a change on
 * the watchlist; and by re-picking after the field list is rebuilt. The last two detach the
 * handler so that no prompt appears. `_lastSelectedInitialDateField` holds the last accepted
 * choice, so a declined prompt can restore it. `HookupEvents` and `UnhookEvents` check
 * `EventsHookedUp` so that subscriptions are neither doubled nor removed twice, and `Dispose`
 * unhooks them.
 */
using System;

using System.ComponentModel;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using Prism.Services;

using Prism.Mvvm;
using System.Windows.Controls;
using System.ComponentModel.DataAnnotations;
using TalteRo.Statusing.Watchlist;
using MSProjectUtilities.Fields;
using MSProjectUtilities;
using Prism.Events;
using Prism.Commands;
using CyraVik.Common.Events;
using Prism.Services.Dialogs;
using Prism.Regions;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistTabViewModel : MSProjectViewModelBase, IHasEvents, IDisposable
    {
        public SingularWatchlist CurrentWatchlist
        {
            get => _currentWatchlist;
            set => SetProperty(ref _currentWatchlist, value);
        }

        public WatchlistItem SelectedWatchlistItem
        {
            get => _selectedWatchlistItem;
            set => SetProperty(ref _selectedWatchlistItem, value);
        }

        public ObservableCollection<IMSPField> SelectableDateFields
        {
            get => _selectableDateFields;
            set => SetProperty(ref _selectableDateFields, value);
        }
        public IMSPField SelectedInitialDateField
        {
            get => _selectedInitialDateField;
            set => SetProperty(ref _selectedInitialDateField, value);
        }

        public BRASATECWatchlistTabViewModel(IMSPHelper mspHelper, IWatchlistTool watchlister, IEventAggregator ea): base(mspHelper)
        {
            // Must be false before `HookupEvents` runs, or that call would subscribe nothing.
            EventsHookedUp = false;

            _watchlister = watchlister;
            _eventAggregator = ea;

            // Runs before the handler is attached; the selection is still null here, so nothing is
            // re-picked.
            PopulateSelectableDateFields();

            HookupEvents();

          }

        private void OnActiveProjectChanged()
        {
            PopulateSelectableDateFields();
        }

        private void BRASATECWatchlistTabViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedInitialDateField))
            {
                // Any change of the selected field made from the combo passes through here and
                // may prompt the user.
                ResetWatchlistDates();
            }
        }

        private void CurrentWatchlist_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // `nameof` gives "InitialDateField", so this matches that property's notification from
            // the watchlist.
            if (e.PropertyName == nameof(CurrentWatchlist.InitialDateField))
            {
                // Mirrors a field change made on the watchlist itself; the handler is detached
                // so that no prompt or reset follows.
                this.PropertyChanged -= BRASATECWatchlistTabViewModel_PropertyChanged;
                this.SelectedInitialDateField = SelectableDateFields.Where(f => f.FieldConstant == CurrentWatchlist.InitialDateField).FirstOrDefault();
                this.PropertyChanged += BRASATECWatchlistTabViewModel_PropertyChanged;
                // The mirrored value counts as accepted and becomes the value a declined prompt
                // returns to.
                _lastSelectedInitialDateField = SelectedInitialDateField;
            }
        }

        private void ResetWatchlistDates()
        {
            // With no watchlist, a selection change only updates this property.
            if (CurrentWatchlist != null)
            {
                // The user is asked to confirm only when the watchlist has items; an empty
                // watchlist takes the new field directly.
                if (CurrentWatchlist.Items.Any())
                {
                    if (System.Windows.Forms.MessageBox.Show("Changing this option will reset the dates in the current watchlist. Would you like to continue?", "BRASATEC Watchlist", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        // If the watchlist raises a change for `InitialDateField`,
                        // `CurrentWatchlist_PropertyChanged` re-selects with this handler
                        // detached, so no second prompt follows.
                        CurrentWatchlist.InitialDateField = SelectedInitialDateField.FieldConstant;
                        _lastSelectedInitialDateField = SelectedInitialDateField;
                    }
                    else
                    {
                        // On decline the old choice is restored with the handler detached, so the
                        // restore does not prompt again.
                        this.PropertyChanged -= BRASATECWatchlistTabViewModel_PropertyChanged;
                        // Example: A was accepted and the user picks B, then declines; the
                        // selection becomes the listed field with A's constant. If nothing had
                        // been accepted yet, it becomes null.
                        SelectedInitialDateField = _lastSelectedInitialDateField == null ? null : SelectableDateFields.Where(f => f.FieldConstant == _lastSelectedInitialDateField.FieldConstant).FirstOrDefault();
                        this.PropertyChanged += BRASATECWatchlistTabViewModel_PropertyChanged;
                    }
                }
                else
                {
                    CurrentWatchlist.InitialDateField = SelectedInitialDateField.FieldConstant;
                }
            }
        }
        private void OnCurrentWatchlistPassed(SingularWatchlist wl)
        {
            // Set first, because the lambda below reads the new watchlist's `InitialDateField`.
            this.CurrentWatchlist = wl;
            // Syncing to a newly passed watchlist must not prompt or reset its dates.
            this.PropertyChanged -= BRASATECWatchlistTabViewModel_PropertyChanged;
            this.SelectedInitialDateField = SelectableDateFields.Where(f => f.FieldConstant == CurrentWatchlist.InitialDateField).FirstOrDefault();
            this.PropertyChanged += BRASATECWatchlistTabViewModel_PropertyChanged;
            _lastSelectedInitialDateField = SelectedInitialDateField;
            // Removing before adding keeps a single subscription when the same watchlist is passed
            // again.
            this.CurrentWatchlist.PropertyChanged -= CurrentWatchlist_PropertyChanged;
            this.CurrentWatchlist.PropertyChanged += CurrentWatchlist_PropertyChanged;
        }

        /// <summary>
        /// Builds the list from the tool's settings; the selected instance may not be in the new
        /// collection, so it is re-picked by constant.
        /// </summary>
        private void PopulateSelectableDateFields()
        {
            var ldf = new List<IMSPField>();
            ldf = _watchlister.Settings.GetSelectableDateFields();

            this.SelectableDateFields = new ObservableCollection<IMSPField>(ldf);

            if (SelectedInitialDateField != null)
            {
                // Detached so that re-picking the same field does not prompt the user or reset
                // dates.
                this.PropertyChanged -= BRASATECWatchlistTabViewModel_PropertyChanged;
                // Becomes null when the rebuilt list has no field with the same constant.
                SelectedInitialDateField = SelectableDateFields.Where(f => f.FieldConstant == SelectedInitialDateField.FieldConstant).FirstOrDefault();
                this.PropertyChanged += BRASATECWatchlistTabViewModel_PropertyChanged;
            }
        }

        /// <summary>
        /// Its execute method does nothing, so selection effects come only from the
        /// `PropertyChanged` handler.
        /// </summary>
        public DelegateCommand<SelectionChangedEventArgs> SelectedInitialDateFieldChangedCommand
        {
            get
            {
                return _selectedInitialDateFieldChangedCommand ?? (_selectedInitialDateFieldChangedCommand = new DelegateCommand<SelectionChangedEventArgs>(ExecuteInitialDateFieldSelectionChangedCommand, CanExecuteInitialDateFieldSelectionChangedCommand));
            }
        }

        void ExecuteInitialDateFieldSelectionChangedCommand(SelectionChangedEventArgs parameter)
        {
        }
        bool CanExecuteInitialDateFieldSelectionChangedCommand(SelectionChangedEventArgs parameter)
        {
            return true;
        }

        public DelegateCommand GotoWatchItemCommand
        {
            get
            {
                return _gotoWatchItemCommand ?? (_gotoWatchItemCommand = new DelegateCommand(ExecuteGotoWatchItemCommand, CanExecuteGotoWatchItemCommand));
            }
        }

        void ExecuteGotoWatchItemCommand()
        {
            // Does nothing when no item is selected.
            if(SelectedWatchlistItem != null)
            {
                SelectedWatchlistItem.MSPTask.Select(_mspHelper.MultiProject);
            }
        }
        bool CanExecuteGotoWatchItemCommand()
        {
            return true;
        }

        /// <summary>
        /// The flag keeps repeated calls from subscribing handlers more than once.
        /// </summary>
        public void HookupEvents()
        {
            if (!EventsHookedUp)
            {
                _eventAggregator.GetEvent<CurrentWatchlistChanged>().Subscribe(OnCurrentWatchlistPassed);
                _eventAggregator.GetEvent<ActiveProjectChanged>().Subscribe(OnActiveProjectChanged);
                this.PropertyChanged += BRASATECWatchlistTabViewModel_PropertyChanged;
                EventsHookedUp = true;
            }

        }
        /// <summary>
        /// Only removes subscriptions that `HookupEvents` added, then clears the flag so hooking
        /// can happen again.
        /// </summary>
        public void UnhookEvents()
        {
            if (EventsHookedUp)
            {
                _eventAggregator.GetEvent<CurrentWatchlistChanged>().Unsubscribe(OnCurrentWatchlistPassed);
                _eventAggregator.GetEvent<ActiveProjectChanged>().Unsubscribe(OnActiveProjectChanged);
                this.PropertyChanged -= BRASATECWatchlistTabViewModel_PropertyChanged;
                EventsHookedUp = false;
            }
        }

        /// <summary>
        /// Disposing only detaches the event subscriptions.
        /// </summary>
        public void Dispose()
        {
            this.UnhookEvents();
        }
    }
}
