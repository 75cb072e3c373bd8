/*
 * Backs a Microsoft Project task pane that keeps per-project watchlists of tasks. Initialize finds
 * or creates the watchlist collection for the active project, chooses one of its three watchlists
 * from the selected tab's header, publishes that choice through the event aggregator, and then
 * hooks events here and on the tab view model; Dispose unhooks both. The add, refresh, clear,
 * filter and settings commands act on the current watchlist or the shared settings and are
 * disabled while IsBusy is true. Closing the settings dialog saves new settings and pushes the
 * default initial date field onto empty watchlists. Project events drop a closing project's
 * collection and refresh on project change when calculation is automatic.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Events;
using CyraVik.Common.Forms.ViewModels;
using TalteRo.Statusing.Watchlist;
using MibeTra.Models;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Controls;
using static MibeTra.Views.ViewHelper;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistViewModel : MSPEventsViewModelBase, ITaskPaneViewModel
    {
        /// <summary>
        /// Raised only by OnCloseRequested, with this view model as sender and empty event args.
        /// </summary>
        public event EventHandler CloseRequested;
        /// <summary>
        /// Holds the settings and the watchlist collections of every open project; this view model
        /// reads and changes both.
        /// </summary>
        public TalteRo.Statusing.Watchlist.IWatchlistTool Watchlister
        {
            get => _watchlister;
            set => SetProperty(ref _watchlister, value);
        }

        /// <summary>
        /// The active project's collection, set by SetCurrentProjectWatchlists; its Watch1, Watch2
        /// and Watch3 are what SetCurrentWatchlist chooses from.
        /// </summary>
        public ProjectWatchlistCollection CurrentProjectWatchlists
        {
            get => _currentProjectWatchlists;
            set => SetProperty(ref _currentProjectWatchlists, value);
        }

        /// <summary>
        /// The watchlist that the refresh, clear and filter commands act on.
        /// </summary>
        public SingularWatchlist CurrentWatchlist
        {
            get => _currentWatchlist;
            set => SetProperty(ref _currentWatchlist, value);
        }

        /// <summary>
        /// Its header text decides which watchlist is current; the PropertyChanged handler below
        /// re-runs that choice when this changes.
        /// </summary>
        public TabItem SelectedTab
        {
            get => _selectedTab;
            set => SetProperty(ref _selectedTab, value);
        }

        public BRASATECWatchlistTabViewModel TabVM
        {
            get => _tabVM;
            set => SetProperty(ref _tabVM, value);
        }


        /// <summary>
        /// Reading each command property here creates it lazily, and ObservesProperty makes those
        /// four re-check CanExecute whenever IsBusy changes.
        /// </summary>
        public BRASATECWatchlistViewModel(MSProjectUtilities.IMSPHelper mspHelper, IWatchlistTool watchlister, IEventAggregator ea, BRASATECWatchlistTabViewModel tabVm) : base(mspHelper)
        {
            TabVM = tabVm;
            Watchlister = watchlister;
            _eventAggregator = ea;
            AddWatchCommand.ObservesProperty(() => IsBusy);
            RefreshWatchCommand.ObservesProperty(() => IsBusy);
            ClearWatchCommand.ObservesProperty(() => IsBusy);
            FilterForWatchlistCommand.ObservesProperty(() => IsBusy);
        }

        /// <summary>
        /// Only a SelectedTab change matters; every other property name is ignored.
        /// </summary>
        private void BRASATECWatchlistViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedTab))
            {
                SetCurrentWatchlist();
            }
        }



        /// <summary>
        /// Order matters: the project collection must be set before SetCurrentWatchlist reads
        /// Watch1 to Watch3, and events are hooked only once that state exists.
        /// </summary>
        public void Initialize()
        {
            _mspHelper.Fields.RefreshCustomFields();
            SetCurrentProjectWatchlists();
            SetCurrentWatchlist();
            HookupEvents();
            TabVM.HookupEvents();
        }


        /// <summary>
        /// Matches a collection by comparing its Project with the active project; the Any check
        /// skips the query when no collections exist, and when none matches a new one is added for
        /// the active project.
        /// </summary>
        private void SetCurrentProjectWatchlists()
        {
            ProjectWatchlistCollection pwlc = null;
            if (Watchlister.ProjectWatchlists.Any())
            {
                pwlc = Watchlister.ProjectWatchlists.Where(pwl => pwl.Project == _mspHelper.Application.ActiveProject).FirstOrDefault();
            }
            if (pwlc is null)
            {
                pwlc = Watchlister.AddProjectWatchlistCollection(_mspHelper.Application.ActiveProject);
            }
            CurrentProjectWatchlists = pwlc;
        }

        /// <summary>
        /// The three tests are separate ifs, not else-if, so the last match wins: a header "Watch
        /// 2" matches only the second test and selects Watch2, while "Watch 12" matches the first
        /// two and ends on Watch2. With no digit match, CurrentWatchlist keeps its old value.
        /// </summary>
        private void SetCurrentWatchlist()
        {
            if (SelectedTab.Header.ToString().Contains("1"))
            {
                CurrentWatchlist = CurrentProjectWatchlists.Watch1;
            }

            if (SelectedTab.Header.ToString().Contains("2"))
            {
                CurrentWatchlist = CurrentProjectWatchlists.Watch2;
            }

            if (SelectedTab.Header.ToString().Contains("3"))
            {
                CurrentWatchlist = CurrentProjectWatchlists.Watch3;
            }
            // Published on every call, even when the value did not change, so subscribers receive
            // the current watchlist after each tab switch.
            _eventAggregator.GetEvent<CurrentWatchlistChanged>().Publish(CurrentWatchlist);
        }

        /// <summary>
        /// The ?? keeps one command instance after the first read, so the IsBusy observation set in
        /// the constructor stays attached.
        /// </summary>
        public DelegateCommand AddWatchCommand => _addWatchCommand ?? (_addWatchCommand = new DelegateCommand(ExecuteAddWatchCommand, CanExecuteAddWatchCommand));

        /// <summary>
        /// Picks the tasks to add based on the DefaultWatchSelection setting: the user's selection,
        /// zero-duration tasks, or tasks whose Flag N field is yes, where each FlagNYes maps to
        /// pjTaskFlagN.
        /// </summary>
        private Microsoft.Office.Interop.MSProject.Task[] GetTasksToAddToWatch()
        {
            // Starts as an empty array, so an unmatched setting reaches the default case and
            // returns zero tasks instead of null.
            Microsoft.Office.Interop.MSProject.Task[] tasks = new Microsoft.Office.Interop.MSProject.Task[0];
            switch (Watchlister.Settings.DefaultWatchSelection)
            {
                case AddWatchSelection.SelectedItems:
                    tasks = _mspHelper.Application.SelectedTasks();
                    break;
                case AddWatchSelection.ZeroDurationItems:
                    tasks = _mspHelper.Application.ActiveProject.GetZeroDurationTasks();
                    break;
                case AddWatchSelection.Flag1Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag1);
                    break;
                case AddWatchSelection.Flag2Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag2);
                    break;
                case AddWatchSelection.Flag3Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag3);
                    break;
                case AddWatchSelection.Flag4Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag4);
                    break;
                case AddWatchSelection.Flag5Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag5);
                    break;
                case AddWatchSelection.Flag6Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag6);
                    break;
                case AddWatchSelection.Flag7Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag7);
                    break;
                case AddWatchSelection.Flag8Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag8);
                    break;
                case AddWatchSelection.Flag9Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag9);
                    break;
                case AddWatchSelection.Flag10Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag10);
                    break;
                case AddWatchSelection.Flag11Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag11);
                    break;
                case AddWatchSelection.Flag12Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag12);
                    break;
                case AddWatchSelection.Flag13Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag13);
                    break;
                case AddWatchSelection.Flag14Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag14);
                    break;
                case AddWatchSelection.Flag15Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag15);
                    break;
                case AddWatchSelection.Flag16Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag16);
                    break;
                case AddWatchSelection.Flag17Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag17);
                    break;
                case AddWatchSelection.Flag18Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag18);
                    break;
                case AddWatchSelection.Flag19Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag19);
                    break;
                case AddWatchSelection.Flag20Yes:
                    tasks = _mspHelper.Application.ActiveProject.GetFlaggedTasks(Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag20);
                    break;
                default:
                    break;
            }
            return tasks;
        }

        /// <summary>
        /// Every command guard in this class is simply !IsBusy.
        /// </summary>
        private bool CanExecuteAddWatchCommand() => !IsBusy;
        public DelegateCommand RefreshWatchCommand => _refreshWatchCommand ?? (_refreshWatchCommand = new DelegateCommand(ExecuteRefreshWatchCommand, CanExecuteRefreshWatchCommand));

        private void ExecuteRefreshWatchCommand()
        {
            // The null-conditional makes refresh do nothing when no watchlist has been chosen yet.
            CurrentWatchlist?.Refresh();
        }

        private bool CanExecuteRefreshWatchCommand() => !IsBusy;
        public DelegateCommand ClearWatchCommand => _clearWatchCommand ?? (_clearWatchCommand = new DelegateCommand(ExecuteClearWatchCommand, CanExecuteClearWatchCommand));

        private void ExecuteClearWatchCommand()
        {
            CurrentWatchlist.Items?.Clear();
        }

        private bool CanExecuteClearWatchCommand() => !IsBusy;
        public DelegateCommand FilterForWatchlistCommand => _filterForWatchlistCommand ?? (_filterForWatchlistCommand = new DelegateCommand(ExecuteFilterForWatchlistCommand, CanExecuteFilterForWatchlistCommand));

        private void ExecuteFilterForWatchlistCommand()
        {
            // Filtering runs only when the watchlist has at least one item; an empty list leaves
            // the project view unchanged.
            if (CurrentWatchlist.Items.Any())
            {
                // Each watchlist item is reduced to its Project task, and that list is handed to
                // the view filter along with the multi-project helper.
                MSPViewUtilities.FilterForTaskList(CurrentWatchlist.Items.Select(wli => wli.MSPTask).ToList(), true, _mspHelper.MultiProject);
            }
        }

        private bool CanExecuteFilterForWatchlistCommand() => !IsBusy;

        public DelegateCommand OpenSettingsDialogCommand => _openSettingsDialogCommand ?? (_openSettingsDialogCommand = new DelegateCommand(ExecuteOpenSettingsDialogCommand, CanExecuteOpenSettingsDialogCommand));

        private void ExecuteOpenSettingsDialogCommand()
        {
            // The dialog receives the live settings object under the key "WatchlistSettings" and
            // returns its result under "NewSettings".
            var parameters = new DialogParameters();
            parameters.Add("WatchlistSettings", Watchlister.Settings);
            ShowDialogWindowCenter("BRASATECWatchlistSettings", parameters, OnSettingsDialogClosed, true);
        }

        private void OnSettingsDialogClosed(IDialogResult obj)
        {
            // A null result, or one with no parameters, leaves the settings untouched and shows no
            // message.
            if (!(obj is null) && obj.Parameters.Count > 0)
            {
                var newSettings = obj.Parameters.GetValue<WatchlistSettings>("NewSettings");
                // The returned object replaces the settings before Save runs, so Save persists the
                // new values.
                Watchlister.Settings = newSettings;
                Watchlister.Settings.Save();
                foreach (var pwlc in Watchlister.ProjectWatchlists)
                {
                    // Reflection gathers every public property whose type is named
                    // SingularWatchlist on each collection. The match uses the short type name, so
                    // it covers Watch1 to Watch3 and any other property with that type name.
                    var watchlists = pwlc.GetType().GetProperties().Where(prop => prop.PropertyType.Name == "SingularWatchlist").Select(prop => (prop.GetValue(pwlc)) as SingularWatchlist);
                    foreach (var wl in watchlists)
                    {
                        // Only empty watchlists take the new default initial date field; lists
                        // that already hold items keep their current field.
                        if (!wl.Items.Any())
                        {
                            wl.InitialDateField = Watchlister.Settings.DefaultInitialDateField;
                        }
                    }
                }
                System.Windows.Forms.MessageBox.Show("Watchlist settings have been saved.", "BRASATEC Watchlist Tool", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
        }

        private bool CanExecuteOpenSettingsDialogCommand() => !IsBusy;
        private void _prjEvents_ProjectBeforeClose(Microsoft.Office.Interop.MSProject.Project pj, ref bool Cancel)
        {
            // Only the collection for the closing project pj is removed; its watchlists are
            // dropped when that project closes.
            var closingPwlc = Watchlister.ProjectWatchlists.Where(pwl => pwl.Project == pj).FirstOrDefault();
            // Nothing is removed when the closing project has no collection.
            if (!(closingPwlc is null))
            {
                Watchlister.ProjectWatchlists.Remove(closingPwlc);
            }
        }

        private void OnCloseRequested()
        {
            CloseRequested?.Invoke(this, EventArgs.Empty);
        }

        private void _activePrj_Change(Microsoft.Office.Interop.MSProject.Project pj)
        {
            // Only automatic calculation triggers a refresh on project change; otherwise the list
            // stays as it is until the Refresh command runs. The refresh targets CurrentWatchlist,
            // which this handler does not re-select.
            if (Watchlister.Settings.DefaultCalculation == TalteRo.ToolCalculationStatus.Automatic)
            {
                ExecuteRefreshWatchCommand();
            }
        }

        /// <summary>
        /// Undoes the two hookups that Initialize made, here and on the tab view model.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
            TabVM.UnhookEvents();
        }
    }
}
