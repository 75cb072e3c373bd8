/*
 * Shows the changes recorded in the active MS Project plan as a tree in a task pane, and lets the
 * user start or stop recording, refresh the tree, export the changes to JSON or Excel, clear them
 * and open the recorder settings. Data flows from the recorder's CurrentProjectChanges:
 * SetTrackedChangeHierarchicalItems cleans those changes and turns them into hierarchical items.
 * Removing items from the collection removes the matching recorded changes and then rebuilds the
 * tree. Every command is disabled while IsBusy is true. Initialize fills the tree and hooks
 * events, Dispose unhooks them, and the handlers at the end either mark the view as stale or
 * rebuild it.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Events;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using TalteRo.ChangeTracking;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.Specialized;
using MibeTra;
using Microsoft.Office.Interop.MSProject;
using MibeTra.ViewModels.ChangeTracking;
using System.Windows.Forms;
using MibeTra.Views;
using System.Diagnostics;
using MibeTra.Models;

namespace MibeTra.ViewModels
{
    /// <summary>
    /// View model for <see cref="Views.ChangeRecorder"/>
    /// </summary>
    public partial class ChangeRecorderSummaryViewModel : MSProjectViewModelBase, ITaskPaneViewModel, IDisposable, IHasEvents
    {
        
        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="mspHelper"></param>
        /// <param name="changeRecorder"></param>
        /// <param name="pk"></param>
        /// <param name="ea"></param>
        public ChangeRecorderSummaryViewModel(IMSPHelper mspHelper, ISSIChangeRecorder changeRecorder, IProgressKeeper pk, IEventAggregator ea) 
            : base(mspHelper)
        {
            _savedFields = new List<IMSPField>();
            _trackedChangeHieracrchicalItems = new FlexibleObservableCollection<TrackedChangeHierarchicalItem>();
            _changeRecorder = changeRecorder;
            _pk = pk;
            _ea = ea;
            // Taken from the MS Project application's user name when the view model is built.
            ChangeMaker = _mspHelper.Application.UserName;
            // The lambda adapts the single-argument collection event to the handler's signature,
            // passing null as the sender, which the handler never reads.
            TrackedChangeHieracrchicalItems.AfterOnCollectionChanged += (e) => TrackedChangeHieracrchicalItems_CollectionChanged(null, e);

            // ObservesProperty makes each command raise CanExecuteChanged whenever IsBusy changes,
            // so its button is enabled or disabled without manual calls. Reading these properties
            // here also creates the lazily built commands.
            ToggleChangeRecordingCommand.ObservesProperty(() => IsBusy);
            RefreshRecordedChangedCommand.ObservesProperty(() => IsBusy);
            DownloadChangesCommand.ObservesProperty(() => IsBusy);
            ExportChangesToExcelCommand.ObservesProperty(() => IsBusy);
            ClearRecordedChangesCommand.ObservesProperty(() => IsBusy);
            OpenSettingsCommand.ObservesProperty(() => IsBusy);
            
        }

        /// <summary>
        /// Occurs when the task pane should be closed.
        /// </summary>
        public event EventHandler CloseRequested;

        /// <summary>
        /// Reacts only to Remove actions. The Add notifications raised while the tree is rebuilt
        /// therefore do not re-enter this handler.
        /// </summary>
        private void TrackedChangeHieracrchicalItems_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                // An item that carries its own tracked change removes only that change. A grouping
                // item without one removes the change of every descendant that has one. For
                // example, removing a group whose two children each hold a change removes both
                // changes from CurrentProjectChanges.
                foreach (TrackedChangeHierarchicalItem item in e.OldItems)
                {
                    if (item.HasTrackedChange)
                    {
                        ChangeRecorder.CurrentProjectChanges.RemoveChange(item.TrackedChange);
                    }
                    else
                    {
                        foreach (TrackedChangeHierarchicalItem subItem in item.GetAllChildren())
                        {
                            if (subItem.HasTrackedChange)
                            {
                                ChangeRecorder.CurrentProjectChanges.RemoveChange(subItem.TrackedChange);
                            }
                        }
                    }
                }

                // The tree is regenerated from what the recorder still holds, rather than patched
                // in place.
                SetTrackedChangeHierarchicalItems();
            }
        }

        /// <summary>
        /// Clears the collection first, so when there are no project changes, or none tracked, the
        /// pane is left empty. These early returns come before IsBusy, IsRefreshing and
        /// NeedsRefresh are touched, so all three keep their previous values.
        /// </summary>
        private void SetTrackedChangeHierarchicalItems()
        {
            TrackedChangeHieracrchicalItems.Clear();

            if (_changeRecorder.CurrentProjectChanges == null) return;
            if (!_changeRecorder.CurrentProjectChanges.HasTrackedChanges) return;

            IsBusy = true;
            IsRefreshing = true;
            // CleanChanges filters the recorded changes using the recorder settings and can remove
            // all of them, which is why HasTrackedChanges is checked again before building.
            _changeRecorder.CurrentProjectChanges.CleanChanges(_changeRecorder.Settings);
            if (_changeRecorder.CurrentProjectChanges.HasTrackedChanges)
            {
                // The helper fills the collection it is given and reports progress through the
                // shared progress keeper.
                ChangeTrackingSummaryHelper.SetTrackedChangesHierarchy(_changeRecorder.CurrentProjectChanges, TrackedChangeHieracrchicalItems, _mspHelper, _pk);

                // Only the top-level items held directly in the collection are expanded and made
                // visible; their descendants keep whatever state the helper gave them.
                foreach (var item in TrackedChangeHieracrchicalItems)
                {
                    item.IsExpanded = true;
                    item.IsVisible = true;
                }
            }
            // Restores the default Windows Forms cursor once building has finished.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            IsRefreshing = false;
            IsBusy = false;

            // Reached only when the method gets past both early returns.
            NeedsRefresh = false;
        }

        private ISSIChangeRecorder _changeRecorder;
        /// <summary>
        /// Tool for recording changes in the currently active MS Project
        /// </summary>
        public ISSIChangeRecorder ChangeRecorder
        {
            get { return _changeRecorder; }
            set { SetProperty(ref _changeRecorder, value); }
        }

        private string _changeRecordingToggleMessage;
        /// <summary>
        /// Contains the message displayed when the change recording toggle button is hovered over.
        /// </summary>
        public string ChangeRecordingToggleMessage
        {
            get { return _changeRecordingToggleMessage; }
            set { SetProperty(ref _changeRecordingToggleMessage, value); }
        }

        private string _changeMaker;
        /// <summary>
        /// True Name of the person whose changes are being recorded.
        /// </summary>
        public string ChangeMaker
        {
            get { return _changeMaker; }
            set { SetProperty(ref _changeMaker, value); }
        }

        /// <summary>
        /// Set to true when a change is recorded and reset by a full rebuild, so it shows that the
        /// tree lags behind the recorder.
        /// </summary>
        private bool _needsRefresh;
        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="ChangeRecorderSummaryViewModel"/> needs refresh.
        /// </summary>
        /// <value>
        ///   <c>true</c> if needs refresh; otherwise, <c>false</c>.
        /// </value>
        public bool NeedsRefresh
        {
            get { return _needsRefresh; }
            set { SetProperty(ref _needsRefresh, value); }
        }

        /// <summary>
        /// True only while the tree is being rebuilt or the JSON download is running.
        /// </summary>
        private bool _isRefreshing;
        /// <summary>
        /// True when the view is being updated from the model
        /// </summary>
        public bool IsRefreshing
        {
            get { return _isRefreshing; }
            set { SetProperty(ref _isRefreshing, value); }
        }

        private FlexibleObservableCollection<TrackedChangeHierarchicalItem> _trackedChangeHieracrchicalItems;
        /// <summary>
        /// A hierarchical representation of the changes recorded by the <see cref="ChangeRecorder"/>
        /// </summary>
        public FlexibleObservableCollection<TrackedChangeHierarchicalItem> TrackedChangeHieracrchicalItems
        {
            get { return _trackedChangeHieracrchicalItems; }
            set { SetProperty(ref _trackedChangeHieracrchicalItems, value); }
        }
      
        private DelegateCommand _refreshRecordedChangesCommand;
        /// <summary>
        /// Rebuilds <see cref="TrackedChangeHieracrchicalItems"/> from the recorded changes
        /// </summary>
        public DelegateCommand RefreshRecordedChangedCommand
        {
            get
            {
                // Created on first access; the constructor's ObservesProperty call triggers that
                // access.
                return _refreshRecordedChangesCommand ?? (_refreshRecordedChangesCommand =
                    new DelegateCommand(ExecuteRefreshRecordedChangedCommand, CanExecuteRefreshRecordedChangedCommand));
            }
        }
        private void ExecuteRefreshRecordedChangedCommand()
        {
            SetTrackedChangeHierarchicalItems();
        }
        private bool CanExecuteRefreshRecordedChangedCommand()
        {
            return (!IsBusy);
        }


        private DelegateCommand _toggleChangeRecordingCommand;
        /// <summary>
        /// Starts and stops the <see cref="ChangeRecorder"/>
        /// </summary>
        public DelegateCommand ToggleChangeRecordingCommand
        {
            get { return _toggleChangeRecordingCommand ?? (_toggleChangeRecordingCommand = new DelegateCommand(ExecuteToggleChangeRecordingCommand, CanExecuteToggleChangeRecordingCommand)); }
        }
        /// <summary>
        /// Recording is refused outright when the active project contains inserted subprojects.
        /// Stopping tells the user how to resume. Starting needs the settings dialog first when no
        /// recorded-changes entry matches the active project. In that case the dialog opens with
        /// CloseOnSave set, and recording starts only in its callback. For example, the first start
        /// on a fresh project finds a count of 0, opens the settings, and begins tracking after the
        /// user confirms with OK.
        /// </summary>
        private void ExecuteToggleChangeRecordingCommand()
        {
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                MessageBox.Show("Changes cannot be recorded in a Project with inserted subprojects.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (_changeRecorder.CurrentlyRecordingChanges)
            {
                _changeRecorder.StopTrackingChanges();
                MessageBox.Show("Changes are no longer being recorded. Click the Record Changes button to resume recording.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                bool requestSettings = false;
                if (_changeRecorder.AllProjectChanges.Count == 0)
                {
                    requestSettings = true;
                }
                else
                {
                    // Finds the entry whose Project is the currently active MS Project project; a
                    // null result means this project has no settings yet.
                    var prjChanges = _changeRecorder.AllProjectChanges.FirstOrDefault(x => x.Project == _mspHelper.Application.ActiveProject);
                    if (prjChanges == null)
                    {
                        requestSettings = true;
                    }
                   
                }
                if (requestSettings)
                {
                    OpenSettings(true, OnChangeRecorderSettingsClosed);
                }
                else
                {
                    _changeRecorder.StartTrackingChanges();
                }
            }
        }
        private bool CanExecuteToggleChangeRecordingCommand()
        {
            return (!IsBusy);
        }

        /// <summary>
        /// Callback for the settings dialog opened by the toggle command. Any result other than OK
        /// leaves recording off.
        /// </summary>
        private void OnChangeRecorderSettingsClosed(IDialogResult obj)
        {
            if (obj.Result == ButtonResult.OK)
            {
                _changeRecorder.StartTrackingChanges();
            }
        }

        private DelegateCommand _downloadChangesCommand;
        /// <summary>
        /// Converts the recorded changes to json and opens the export directory.
        /// </summary>
        public DelegateCommand DownloadChangesCommand
        {
            get { return _downloadChangesCommand ?? (_downloadChangesCommand = new DelegateCommand(ExecuteDownloadChangesCommand, CanExecuteDownloadChangesCommand)); }
        }
        /// <summary>
        /// A null change set and an empty one produce the same warning. Otherwise the changes are
        /// cleaned, written as JSON into the export directory and marked as no longer needing
        /// download, and then that directory is opened through the shell.
        /// </summary>
        private void ExecuteDownloadChangesCommand()
        {
            if (_changeRecorder.CurrentProjectChanges == null)
            {
                MessageBox.Show("No changes have been recorded for this project yet.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            if (_changeRecorder.CurrentProjectChanges.HasTrackedChanges)
            {
                IsBusy = true;
                // Resets the shared progress indicator before the compile step.
                _pk.Value = 0;
                _pk.Message = "Compiling recorded changes...";

                IsRefreshing = true;
                _changeRecorder.CurrentProjectChanges.CleanChanges(_changeRecorder.Settings);

                _changeRecorder.CurrentProjectChanges.ConvertChangesToJson(new System.IO.DirectoryInfo(_changeRecorder.Settings.ExportDirectory));
                _changeRecorder.CurrentProjectChanges.ChangesNeedToBeDownloaded = false;
                Process.Start(_changeRecorder.Settings.ExportDirectory);
                IsRefreshing = false;
                IsBusy = false;
            }
            else
            {
                MessageBox.Show("No changes have been recorded for this project yet.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        private bool CanExecuteDownloadChangesCommand()
        {
            return (!IsBusy);
        }

        private DelegateCommand _exportChangesToExcelCommand;
        /// <summary>
        /// Exports the <see cref="RecordedChanges"/> to an excel file
        /// </summary>
        public DelegateCommand ExportChangesToExcelCommand
        {
            get
            {
                return _exportChangesToExcelCommand ?? (_exportChangesToExcelCommand =
                    new DelegateCommand(ExecuteExportChangesToExcelCommand, CanExecuteExportChangesToExcelCommand));
            }
        }
        /// <summary>
        /// Null and empty change sets produce the same warning. IsBusy brackets the export, so
        /// every command is disabled while it runs.
        /// </summary>
        private void ExecuteExportChangesToExcelCommand()
        {
            if (_changeRecorder.CurrentProjectChanges == null)
            {
                MessageBox.Show("No changes have been recorded for this project yet.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            if (_changeRecorder.CurrentProjectChanges.HasTrackedChanges)
            {
                IsBusy = true;
                _changeRecorder.CurrentProjectChanges.ExportToExcel();
                IsBusy = false;
            }
            else
            {
                MessageBox.Show("No changes have been recorded for this project yet.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        private bool CanExecuteExportChangesToExcelCommand()
        {
            return (!IsBusy);
        }

        private DelegateCommand _clearRecordedChangesCommand;
        /// <summary>
        /// Clears the recorded changes.
        /// </summary>
        public DelegateCommand ClearRecordedChangesCommand
        {
            get
            {
                return _clearRecordedChangesCommand ?? (_clearRecordedChangesCommand =
                    new DelegateCommand(ExecuteClearRecordedChangesCommand,
                        CanExecuteClearRecordedChangesCommand));
            }
        }
        /// <summary>
        /// Warns only when there is no change set. Otherwise both the recorder's changes and the
        /// displayed tree are emptied directly, so no rebuild is needed.
        /// </summary>
        private void ExecuteClearRecordedChangesCommand()
        {
            if (_changeRecorder.CurrentProjectChanges == null)
            {
                MessageBox.Show("No changes have been recorded for this project yet.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else
            {
                ChangeRecorder.CurrentProjectChanges.ClearChanges();
                TrackedChangeHieracrchicalItems.Clear();
            }
        }
        private bool CanExecuteClearRecordedChangesCommand()
        {
            return (!IsBusy);
        }

        private DelegateCommand _openSettingsCommand;
        /// <summary>
        /// Opens the settings for <see cref="ChangeRecorder"/>
        /// </summary>
        /// <returns></returns>
        public DelegateCommand OpenSettingsCommand
        {
            get { return _openSettingsCommand ?? (_openSettingsCommand = new DelegateCommand(ExecuteOpenSettingsCommand, CanExecuteOpenSettingsCommand)); }
        }
        /// <summary>
        /// Settings can be opened only after recording stops. If the user answers No, nothing
        /// happens. The dialog is opened without CloseOnSave or a callback, so recording is not
        /// restarted afterwards.
        /// </summary>
        private void ExecuteOpenSettingsCommand()
        {
            if (_changeRecorder.CurrentlyRecordingChanges)
            {
                if (MessageBox.Show("Settings cannot be adjusted while changes are currently being recorded. Would you like to stop recording?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                {
                    _changeRecorder.StopTrackingChanges();

                    OpenSettings(false);
                }
            }
            else
            {
                OpenSettings(false);
            }
        }
        /// <summary>
        /// Opens the dialog registered as "ChangeRecorderOptions" and passes CloseOnSave as a
        /// dialog parameter. The callback may be null when the caller does not need the result.
        /// </summary>
        private void OpenSettings(bool closeOnSave, Action<IDialogResult> callback = null)
        {
            var p = new DialogParameters();
            p.Add("CloseOnSave", closeOnSave);
            ViewHelper.ShowDialogWindowCenter("ChangeRecorderOptions", p, callback, true);
        }
        private bool CanExecuteOpenSettingsCommand()
        {
            return (!IsBusy);
        }
        
        /// <summary>
        /// Disposal only unhooks events; nothing else is released here.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
        }

        /// <summary>
        /// The constructor creates only an empty collection, so the pane shows no recorded changes
        /// until this runs. The tree is built first and the event handlers are attached afterwards.
        /// </summary>
        public void Initialize()
        {
            SetTrackedChangeHierarchicalItems();
            HookupEvents();
        }

        /// <summary>
        /// Each time a window is activated, the now-active project is checked for subprojects. If
        /// it has any, the user is warned and the pane asks to be closed. The window argument is
        /// not used.
        /// </summary>
        private void _prjEvents_WindowActivate(Window activatedWindow)
        {
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                MessageBox.Show("Changes cannot be recorded in a Project with inserted subprojects. The task pane will now close.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                OnCloseRequested();
            }
        }
        /// <summary>
        /// The null-conditional call means nothing happens when no one is subscribed to
        /// CloseRequested.
        /// </summary>
        private void OnCloseRequested()
        {
            CloseRequested?.Invoke(this, EventArgs.Empty);
        }
        /// <summary>
        /// Each recorded change only sets a flag. The tree itself is rebuilt later by the refresh
        /// command or by a change of the current project changes.
        /// </summary>
        private void _changeRecorder_AfterChangeRecorded(object sender, EventArgs e)
        {
            NeedsRefresh = true;
        }

        /// <summary>
        /// Unlike the per-change handler, this one rebuilds the tree immediately.
        /// </summary>
        private void _changeRecorder_AfterCurrentProjectChangesChanged(object sender, EventArgs e)
        {
            SetTrackedChangeHierarchicalItems();
        }

    }
}
