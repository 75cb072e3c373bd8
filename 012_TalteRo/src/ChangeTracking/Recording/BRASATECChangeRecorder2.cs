/*
 * Records the edits a user makes to the active Microsoft Project file into a per-project
 * RecordedChanges record. Project application events drive the recording, and they are switched on
 * and off by StartTrackingChanges and StopTrackingChanges. Each handler filters by settings and
 * state, then finds or creates a tracked task, assignment, dependency or snapshot entry and stores
 * its original and current values. It stamps the entry with a number from the record's shared
 * change counter and calls AfterChange, which flags the record for download and raises
 * AfterChangeRecorded. Clipboard and keyboard monitors capture the tracking IDs of copied tasks so
 * that tasks created by the next paste can be linked back to them. Window-activation and close
 * handlers move tracking between the open projects held in AllProjectChanges, offer to resume
 * recording, and export a record as JSON into Settings.ExportDirectory.
 */
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Models;
using MSProjectUtilities.Utilities;
using Prism.Events;
using Prism.Mvvm;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using CyraVik.Common;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Globalization;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using io = System.IO;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using IEventInfo = Microsoft.Office.Interop.MSProject.EventInfo;
using IEventInterface = Microsoft.Office.Interop.MSProject._EProjectApp2_Event;

namespace TalteRo.ChangeTracking.Recording
{
    public partial class BRASATECChangeRecorder2 : BindableBase, ISSIChangeRecorder, ISSIChangeTrackingTool<ChangeRecorderSettings>, IDisposable
    {
        private readonly ISSILogger _logger;
        private readonly IEventAggregator _ea;
        private readonly IProgressKeeper _pk;
        private IEventInterface _prjEvents;

        private Microsoft.Office.Interop.MSProject.Project _currentProject;
        /// <summary>
        /// Set once StartTrackingChanges has succeeded and never cleared here, so the
        /// window-activation handler keeps following project switches even after recording stops.
        /// </summary>
        private bool _changeTrackingStarted = false;
        /// <summary>
        /// True between the before-new-task event and the end of the task-new handler, so that
        /// field-change events fired while a task is being created are not recorded as edits.
        /// </summary>
        private bool _newTaskIsBeingAdded = false;
        private ClipboardMonitor _clipboardMonitor;
        private KeyboardPasteMonitor _keyboardPasteMonitor;
        /// <summary>
        /// Tracking unique IDs of the tasks captured on the last copy, in selection order; tasks
        /// created by a paste consume them in the same order.
        /// </summary>
        private List<string> _trackingUidsCopiedToClipboard;
        /// <summary>
        /// Raised by CheckPaste when a paste is about to create copied tasks, and cleared once
        /// every captured ID has been handed out; it also suppresses recording of new assignments
        /// during the paste.
        /// </summary>
        private bool _tasksBeingAddedFromPaste = false;
        /// <summary>
        /// Index of the next entry in _trackingUidsCopiedToClipboard to give to a pasted task.
        /// </summary>
        private int _countOfTasksAddedFromPaste = 0;
        /// <summary>
        /// Display name of the task Unique ID field, used as the field argument for FindEx when the
        /// row of a task has to be located.
        /// </summary>
        private string _uidFieldName;
        private bool _isDisposed;

        private bool _currentRecordingChanges;

        public event EventHandler AfterChangeRecorded;

        public event EventHandler AfterCurrentProjectChangesChanged;

        /// <summary>
        /// SetProperty raises PropertyChanged only when the value actually changes, so bound UI
        /// sees transitions between recording and not recording, not repeated sets.
        /// </summary>
        public bool CurrentlyRecordingChanges
        {
            get { return _currentRecordingChanges; }
            private set { SetProperty(ref _currentRecordingChanges, value); }
        }

        private ChangeRecorderSettings _settings;
        public ChangeRecorderSettings Settings
        {
            get { return _settings; }
            set { SetProperty(ref _settings, value); }
        }

        /// <summary>
        /// One RecordedChanges per opened project that has been tracked; entries are matched by
        /// Project reference and removed when their project closes.
        /// </summary>
        private List<RecordedChanges> _allProjectChanges;
        public List<RecordedChanges> AllProjectChanges
        {
            get { return _allProjectChanges; }
            set { SetProperty(ref _allProjectChanges, value); }
        }

        private RecordedChanges _currentProjectChanges;

        /// <summary>
        /// The record for the project currently being tracked. It can be null after a switch to a
        /// project that has never been tracked, which is why most handlers check it first.
        /// </summary>
        public RecordedChanges CurrentProjectChanges
        {
            get { return _currentProjectChanges; }
            set { SetProperty(ref _currentProjectChanges, value); }
        }

        /// <summary>
        /// Turns a PropertyChanged notification for CurrentProjectChanges into the
        /// AfterCurrentProjectChangesChanged event. Because SetProperty compares values, assigning
        /// the same record again raises neither event.
        /// </summary>
        private void BRASATECChangeRecorder2_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(CurrentProjectChanges))
            {
                OnCurrentProjectChangesChanged();
            }
        }

        private void OnCurrentProjectChangesChanged()
        {
            AfterCurrentProjectChangesChanged?.Invoke(this, EventArgs.Empty);
        }

        private void OnAfterChangeRecorded()
        {
            AfterChangeRecorded?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Reloads the project-level part of Settings after the settings have been saved.
        /// </summary>
        private void OnChangeRecordingSettingsSaved()
        {
            Settings.GetProjectLevelSettings();
        }

        #region Methods for Starting and Stopping Change Tracking

        /// <summary>
        /// Does nothing when no project is active or when the active project contains subprojects.
        /// Otherwise it prepares state before the events are turned on, so the first event already
        /// finds _currentProject, _uidFieldName and a non-null CurrentProjectChanges.
        /// </summary>
        public void StartTrackingChanges()
        {
            if (_mspHelper.Application.ActiveProject == null)
            {
                return;
            }
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                return;
            }
            _currentProject = _mspHelper.Application.ActiveProject;
            _uidFieldName = _mspHelper.Application.FieldConstantToFieldName(Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID);
            // Reuses the project's existing record when there is one, so changes recorded before a
            // pause keep accumulating in it and keep their change numbering.
            CurrentProjectChanges = GetActiveProjectTrackedChanges();
            TurnChangeTrackingEventsOn();
            CurrentlyRecordingChanges = true;
            // Stays true after a later stop; only the recording flag is cleared by
            // StopTrackingChanges.
            _changeTrackingStarted = true;
        }

        public void DisplayChangeTrackingMessage()
        {
            MessageBox.Show("Changes are being tracked. Any changes you make to tasks in this file will be recorded until you switch projects, close this file, or click the Stop Tracking Changes button.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Returns, in this order, the current record if it belongs to the active project, then a
        /// matching entry in AllProjectChanges, and otherwise a new record. AllProjectChanges must
        /// already be non-null.
        /// </summary>
        private RecordedChanges GetActiveProjectTrackedChanges()
        {
            if (CurrentProjectChanges != null && CurrentProjectChanges.Project == _mspHelper.Application.ActiveProject)
                return CurrentProjectChanges;

            var projectChanges = AllProjectChanges.FirstOrDefault(pc => pc.Project == _mspHelper.Application.ActiveProject);
            if (projectChanges == null)
            {
                // A new record takes the application user name as its author and is registered in
                // AllProjectChanges so later lookups and the close handler can find it.
                projectChanges = new RecordedChanges(_mspHelper.Application.ActiveProject, _pk, _mspHelper.Fields);
                projectChanges.ChangeAuthor = _mspHelper.Application.UserName;
                AllProjectChanges.Add(projectChanges);
            }
            return projectChanges;
        }
        #endregion

        #region Keyboard Monitoring Events

        /// <summary>
        /// Cut is refused with a warning only; nothing is recorded here.
        /// </summary>
        private void _keyboardPasteMonitor_KeyboardCutDetected(object sender, EventArgs e)
        {
            MessageBox.Show("The cut operation is not available while recording changes. If you would like to cut data, first copy and then delete it.", "Cannot Cut While Recording", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Exceptions are only logged here and never shown, so a failing paste check does not
        /// interrupt the user's paste.
        /// </summary>
        private void _keyboardPasteMonitor_KeyboardPasteDetected(object sender, EventArgs e)
        {
            try
            {
                CheckPaste();
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
            }
        }
        #endregion

        #region Methods for Tracking Tasks Copied or added from Paste Operations

        /// <summary>
        /// Any clipboard update re-runs the copy check; errors are logged silently, unlike the
        /// recording handlers that use HandleRecordingError.
        /// </summary>
        private void _clipBoardMonitor_ClipboardUpdated(object sender, EventArgs e)
        {
            try
            {
                CheckCopy();
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
            }
        }

        /// <summary>
        /// Every clipboard change discards the previous capture. Tracking IDs are captured again
        /// only when the clipboard holds data in the "MPDB" format, so copying ordinary text leaves
        /// the list empty and later pastes are not treated as task copies.
        /// </summary>
        public void CheckCopy()
        {
            _trackingUidsCopiedToClipboard.Clear();
            if (!Clipboard.ContainsData("MPDB"))
            {
                return;
            }
            CaptureSelectedTasks();
        }

        /// <summary>
        /// The paste counts as a task paste only while the clipboard still holds "MPDB" data and
        /// the last copy captured at least one ID. The counter is reset on every paste, so handing
        /// out of IDs always starts at the first captured task.
        /// </summary>
        public void CheckPaste()
        {
            if (Clipboard.ContainsData("MPDB") && _trackingUidsCopiedToClipboard.Count > 0)
            {
                _tasksBeingAddedFromPaste = true;
            }
            else
            {
                _tasksBeingAddedFromPaste = false;
            }
            _countOfTasksAddedFromPaste = 0;
        }

        /// <summary>
        /// Empties the captured list and detaches the clipboard handler, so clipboard updates no
        /// longer trigger CheckCopy after this call.
        /// </summary>
        public void CaptureTasksSelectedOnCut()
        {
            _trackingUidsCopiedToClipboard.Clear();
            _clipboardMonitor.ClipboardUpdated -= _clipBoardMonitor_ClipboardUpdated;           
        }

        /// <summary>
        /// Collects the tracking IDs of the selected non-external tasks. For collapsed summary
        /// tasks it also adds their hidden descendants, because the paste will create those tasks
        /// too. All row navigation runs between OptimizeStart and OptimizeEnd, with OptimizeEnd in
        /// a finally block so it runs even when a step throws.
        /// </summary>
        private void CaptureSelectedTasks()
        {
            var sels = new List<Microsoft.Office.Interop.MSProject.Task>();

            // The selection is copied into a list first because the FindEx and SelectCellDown
            // calls below change the active selection while the loop runs.
            foreach (Microsoft.Office.Interop.MSProject.Task t in _mspHelper.Application.ActiveSelection.Tasks)
            {
                sels.Add(t);
            }

            bool foundSummary = false;
            _mspHelper.Optimizer.OptimizeStart(false);
            try
            {
                foreach (Microsoft.Office.Interop.MSProject.Task t in sels)
                {
                    if (t == null) { continue; }
                    // External tasks are skipped entirely, so they receive no tracking ID and are
                    // not expanded.
                    if (!t.ExternalTask)
                    {
                        AddCopiedTaskToList(t); //track the uid of the task that's about to be copied.
                        if (t.Summary)
                        {
                            foundSummary = true;
                            // The summary row is found by Unique ID and the cursor moved one row
                            // down. If the next row's outline number does not start with this
                            // summary's number plus ".", the children are not shown. For example,
                            // summary 2.3 followed by 2.4 is treated as collapsed, while 2.3
                            // followed by 2.3.1 is not.
                            string currentOutlineNumber = t.OutlineNumber;
                            int tUID = t.UniqueID;
                            _mspHelper.Application.FindEx(_uidFieldName, "Equals", tUID, Type.Missing, Type.Missing, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID, Microsoft.Office.Interop.MSProject.PjComparison.pjCompareEquals, Type.Missing);
                            _mspHelper.Application.SelectCellDown(Type.Missing, Type.Missing);
                            var nextOutlineNumber = string.Empty;
                            if (_mspHelper.Application.ActiveSelectionHasTasks())
                            {
                                nextOutlineNumber = _mspHelper.Application.ActiveCell.Task.OutlineNumber;
                            }                          
                            // An empty next outline number, when there is no task below, never
                            // starts with the prefix, so a summary on the last row is treated as
                            // collapsed and its children are added.
                            if (!nextOutlineNumber.StartsWith(currentOutlineNumber + "."))
                            {
                                AddCollapsedSummaryTasksToListRecursive(t);
                                // Returns the cursor to the summary row so the next iteration
                                // starts from a known position.
                                _mspHelper.Application.FindEx(_uidFieldName, "Equals", tUID, Type.Missing, Type.Missing, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID, Microsoft.Office.Interop.MSProject.PjComparison.pjCompareEquals, Type.Missing);
                            }
                        }
                    }
                }

                //press the down arrow the count of tasks selected so an empty row isn't added to the paste
                if (foundSummary == true)
                {
                    // Only reached when a summary was found, which guarantees sels has at least
                    // one element. The first selected task is found again and SelectRow receives
                    // the count minus one, so four selected tasks give 3.
                    int tUID = sels[0].UniqueID;
                    _mspHelper.Application.FindEx(_uidFieldName, "Equals", tUID, Type.Missing, Type.Missing, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID, Microsoft.Office.Interop.MSProject.PjComparison.pjCompareEquals, Type.Missing);

                    int x = sels.Count;
                    x--;
                    _mspHelper.Application.SelectRow(Type.Missing, Type.Missing, x,Type.Missing, Type.Missing);
                }
            }
            finally
            {
                _mspHelper.Optimizer.OptimizeEnd();
            }
        }

        /// <summary>
        /// Walks the whole outline below a summary depth first, adding each child before that
        /// child's own descendants, which matches the row order the paste will create.
        /// </summary>
        public void AddCollapsedSummaryTasksToListRecursive(Microsoft.Office.Interop.MSProject.Task summaryT)
        {
            foreach (Microsoft.Office.Interop.MSProject.Task t in summaryT.OutlineChildren)
            {
                AddCopiedTaskToList(t); //track the uid of the task that's about to be copied.
               
                if (t.Summary)
                {
                    AddCollapsedSummaryTasksToListRecursive(t);
                }
    
            }
        }

        /// <summary>
        /// Tasks added during this session reuse the TrackingUniqueID already stored on their
        /// AddedPrjTask. Other tasks read the settings' tracking field or get a generated ID from
        /// GetTrackingUniqueID. CurrentProjectChanges must be non-null here.
        /// </summary>
        private void AddCopiedTaskToList(Microsoft.Office.Interop.MSProject.Task t)
        {
            var tUIDString = t.UniqueID.ToString();
            string trackUID;
            AddedPrjTask existingAddTask;
            if (CurrentProjectChanges.AddedTasks.TryGetValue(tUIDString, out existingAddTask))
            {
                trackUID = existingAddTask.TrackingUniqueID;
            }
            else
            {
                trackUID = GetTrackingUniqueID(t, Settings.TrackingUniqueIDField);
            }
            _trackingUidsCopiedToClipboard.Add(trackUID);
        }
        #endregion

        /// <summary>
        /// Only the events and the recording flag are switched off. CurrentProjectChanges and its
        /// contents stay in place so they can still be downloaded or resumed.
        /// </summary>
        public void StopTrackingChanges()
        {
            TurnChangeTrackingEventsOff();
            CurrentlyRecordingChanges = false;
        }

        /// <summary>
        /// Does nothing when there is no record or it has no tracked changes. On Yes it optionally
        /// shows the floating progress bar around the export, then opens the export directory.
        /// </summary>
        public void AskToDownloadTrackedChanges(bool showProgressBar)
        {
            if (CurrentProjectChanges == null || !CurrentProjectChanges.HasTrackedChanges)
            {
                return;
            }

            var response = MessageBox.Show("Would you like to download the current change log?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (response == DialogResult.Yes)
            {
                if (showProgressBar)
                {
                    _ea.GetEvent<OpenFloatingProgressBarEvent>().Publish();
                }
                // Changes are cleaned against the current settings before they are converted, so
                // the JSON written to the export directory reflects the cleaned set.
                CurrentProjectChanges.CleanChanges(Settings);
                CurrentProjectChanges.ConvertChangesToJson(new io.DirectoryInfo(Settings.ExportDirectory));
                // Cleared only after a successful conversion, so the close handler will not export
                // the same record a second time.
                CurrentProjectChanges.ChangesNeedToBeDownloaded = false;
                if (showProgressBar)
                {
                    _ea.GetEvent<CloseFloatingProgressBarEvent>().Publish();
                }
                Process.Start(Settings.ExportDirectory);
            }
        }

        #region Microsoft.Office.Interop.MSProject.Application Events

        /// <summary>
        /// Handles a closing project: it stops recording, reports where the changes are saved,
        /// exports them if an export is still pending, and forgets the project's record. Projects
        /// without a record are ignored, and errors are only logged. Cancel is never set, so
        /// closing always proceeds.
        /// </summary>
        private void Application_ProjectBeforeClose(Microsoft.Office.Interop.MSProject.Project pj, ref bool Cancel)
        {
            try
            {
                var projChanges = AllProjectChanges.FirstOrDefault(pc => pc.Project == pj);
                if (projChanges == null)
                {
                    return;
                }
                // Recording is stopped whenever it is active, whichever project is closing.
                if (CurrentlyRecordingChanges)
                {
                    StopTrackingChanges();
                }
                if (projChanges.HasTrackedChanges)
                {
                    MessageBox.Show("Tracked Changes for " + pj.NameWithoutExtension() + " are saved into:\n\n" + Settings.ExportDirectory, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    // The message is shown for any record with changes, but a new export only runs
                    // when changes were recorded since the last download.
                    if (projChanges.ChangesNeedToBeDownloaded)
                    {
                        try
                        {
                            _ea.GetEvent<OpenFloatingProgressBarEvent>().Publish();
                            projChanges.CleanChanges(Settings);
                            projChanges.ConvertChangesToJson(new io.DirectoryInfo(Settings.ExportDirectory));
                            Process.Start(Settings.ExportDirectory);
                        }
                        finally
                        {
                            // The progress bar is closed in a finally block, so it disappears even
                            // when cleaning or conversion throws.
                            _ea.GetEvent<CloseFloatingProgressBarEvent>().Publish();
                        }
                    }
                }
                // Removing the record means a later reopen of the same file starts with a fresh
                // record.
                AllProjectChanges.Remove(projChanges);
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
            }
        }

        /// <summary>
        /// Reacts only after tracking has been started at least once and only when the active
        /// project really changed. It then re-targets _currentProject and Settings at the new
        /// project before deciding whether to pause or resume.
        /// </summary>
        private void _prjEvents_WindowActivate(Microsoft.Office.Interop.MSProject.Window activatedWindow)
        {
            try
            {
                if (!_changeTrackingStarted)
                {
                    return;
                }

                if (_currentProject == _mspHelper.Application.ActiveProject)
                {
                    return;
                }
                // The field name and the project are refreshed before CurrentProjectChanges is
                // swapped, so later handlers search and compare against the newly active project.
                _uidFieldName = _mspHelper.Application.FieldConstantToFieldName(Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID);
                _currentProject = _mspHelper.Application.ActiveProject;
                Settings.SetProject(_currentProject);
                var newCurrentProjectChanges = AllProjectChanges.FirstOrDefault(pc => pc.Project == _mspHelper.Application.ActiveProject);
                // While recording, the previous project's record is marked to offer resumption,
                // recording is stopped, and the newly active project's record, which is null if it
                // was never tracked, becomes current.
                if (CurrentlyRecordingChanges)
                {
                    MessageBox.Show("Change tracking for " + CurrentProjectChanges.Project.NameWithoutExtension() + " has stopped. To resume tracking changes in that project, return to the it and click the Start Tracking Changes button again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    CurrentProjectChanges.AskToResumeChangeTracking = true;
                    StopTrackingChanges();
                    CurrentProjectChanges = newCurrentProjectChanges;
                }
                else
                {
                    // When not recording, switching to a project whose record was paused by an
                    // earlier switch asks once whether to resume. StartTrackingChanges then reuses
                    // this record through GetActiveProjectTrackedChanges; No offers the download
                    // instead.
                    CurrentProjectChanges = newCurrentProjectChanges;
                    if (CurrentProjectChanges != null && CurrentProjectChanges.AskToResumeChangeTracking)
                    {
                        DialogResult response = MessageBox.Show("Would you like to resume tracking changes in this file?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (response == DialogResult.Yes)
                        {
                            StartTrackingChanges();
                        }
                        else
                        {
                            AskToDownloadTrackedChanges(true);
                        }
                        // The flag is cleared whichever answer is given, so the prompt appears
                        // only on the first return to the project after a pause.
                        CurrentProjectChanges.AskToResumeChangeTracking = false;
                    }
                }
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
            }
        }

        /// <summary>
        /// A baseline save is skipped when baseline recording is off. An interim save is skipped
        /// when interim recording is off. Anything else becomes a snapshot, with the interim target
        /// passed to TrackSnapshot after one is subtracted from it.
        /// </summary>
        private void Application_ProjectBeforeSaveBaseline(Microsoft.Office.Interop.MSProject.Project pj, bool Interim, Microsoft.Office.Interop.MSProject.PjBaselines bl, Microsoft.Office.Interop.MSProject.PjSaveBaselineFrom InterimCopy, Microsoft.Office.Interop.MSProject.PjSaveBaselineTo InterimInto, bool AllTasks, bool RollupToSummaryTasks, bool RollupFromSubtasks, IEventInfo Info)
        {
            try
            {
                if (!_settings.RecordSetBaselinePlans && !Interim)
                {
                    return;
                }
                if (!_settings.RecordSetInterimPlans)
                {
                    if (Interim)
                        return;
                }

                if (Interim)
                {
                    this.TrackSnapshot<TrackedSetInterimPlan>(pj, bl, Interim, InterimInto - 1, AllTasks, InterimCopy);
                }
                else
                {
                    var baselineSnap = this.TrackSnapshot<TrackedSetBaselinePlan>(pj, bl, Interim, InterimInto - 1, AllTasks, InterimCopy);

                    // TrackSnapshot returns null when there is no current record, when the event
                    // belongs to another project, or when the selection cannot be read; no rollup
                    // flags are stored then.
                    if (baselineSnap == null)
                    {
                        return;
                    }

                    // RollupToSummaryTasks is stored as the all-summary rollup flag, and
                    // RollupFromSubtasks as the selected-summary flag.
                    baselineSnap.RollupToAllSummaryTasks = RollupToSummaryTasks;
                    baselineSnap.RollupToSelectedSummaryTasks = RollupFromSubtasks;
                }
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// Interim clears are recorded as snapshots unless their setting is off. A clear of a full
        /// baseline is refused outright by setting Info.Cancel, so Project does not clear it.
        /// </summary>
        private void Application_ProjectBeforeClearBaseline(Microsoft.Office.Interop.MSProject.Project pj, bool Interim, Microsoft.Office.Interop.MSProject.PjBaselines bl, Microsoft.Office.Interop.MSProject.PjSaveBaselineTo InterimFrom, bool AllTasks, IEventInfo Info)
        {
            try
            {
                if (!Settings.RecordClearedInterimPlans)
                {
                    if (Interim)
                        return;
                }
                if (!Interim)
                {
                    MessageBox.Show("You cannot clear baselines while change recording is in progress.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Info.Cancel = true;
                }
                else
                {
                    this.TrackSnapshot<TrackedClearedInterimPlan>(pj, bl, Interim, InterimFrom - 1, AllTasks);
                }
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// Records a task about to be deleted as a DeletedPrjTask keyed by its native Unique ID.
        /// Nothing is recorded when there is no record, when recording is off, or when deleted-task
        /// recording is disabled.
        /// </summary>
        private void Application_ProjectBeforeTaskDelete(Microsoft.Office.Interop.MSProject.Task tsk, ref bool Cancel)
        {
            try
            {

                if (CurrentProjectChanges == null || !CurrentlyRecordingChanges || !Settings.RecordDeletedTasks)
                {
                    return;
                }
                var deletedTasks = CurrentProjectChanges.DeletedTasks;
                // A second delete event for the same Unique ID is ignored, so each deleted task
                // appears once.
                if (deletedTasks.ContainsKey(tsk.UniqueID.ToString()))
                {
                    return;
                }
                var deletedTask = TrackedPrjTask.FromTask(tsk, Settings.TrackingUniqueIDField, TrackedChangeType.Deleted) as DeletedPrjTask;
                // The counter is post-incremented, so if CurrentChangeNumber is 4 this change gets
                // number 5 and the counter becomes 5; the next change then gets 6.
                deletedTask.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                CurrentProjectChanges.DeletedTasks.Add(deletedTask.NativeUniqueID.ToString(), deletedTask);
                AfterChange();
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// Only raises the flag; it is lowered in the finally block of Application_ProjectTaskNew.
        /// </summary>
        private void Application_ProjectBeforeTaskNew(Microsoft.Office.Interop.MSProject.Project pj, ref bool Cancel)
        {
            _newTaskIsBeingAdded = true;
        }

        /// <summary>
        /// Records a newly created task, found by its row ID in the project, as an AddedPrjTask
        /// keyed by its native Unique ID. If a copy-paste is in progress, it links the task to the
        /// next captured tracking ID.
        /// </summary>
        private void Application_ProjectTaskNew(Microsoft.Office.Interop.MSProject.Project pj, int ID)
        {
            try
            {
                if (CurrentProjectChanges == null || !CurrentlyRecordingChanges || !Settings.RecordAddedTasks)
                {
                    return;
                }

                var addedTask = TrackedPrjTask.FromTask(pj.Tasks[ID], Settings.TrackingUniqueIDField, TrackedChangeType.Added) as AddedPrjTask;
                addedTask.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                CurrentProjectChanges.AddedTasks.Add(addedTask.NativeUniqueID.ToString(), addedTask);

                // Pasted tasks take captured IDs in order. With 3 captured IDs, the counter goes
                // 0, 1, 2 and then reaches 3, which clears the paste flag and resets the counter.
                // Any further new task is then recorded as an ordinary addition.
                if (_tasksBeingAddedFromPaste && _countOfTasksAddedFromPaste < _trackingUidsCopiedToClipboard.Count)
                {
                    addedTask.AddedFromPaste = true;
                    addedTask.PastedTrackingUniqueID = _trackingUidsCopiedToClipboard[_countOfTasksAddedFromPaste];
                    ++_countOfTasksAddedFromPaste;
                    if (_countOfTasksAddedFromPaste == _trackingUidsCopiedToClipboard.Count)
                    {
                        _tasksBeingAddedFromPaste = false;
                        _countOfTasksAddedFromPaste = 0;
                    }
                }
                AfterChange();
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
            finally
            {
                // Lowered in finally so that a failed recording does not leave task-change
                // recording suppressed.
                _newTaskIsBeingAdded = false;
            }
        }

        /// <summary>
        /// Filters a pending task field edit and sends it to the matching tracker. Edits are
        /// skipped when there is no record, for the task with Unique ID 0, while a task is being
        /// created, for ignored fields, and when the new value equals the current one. Resource
        /// names become assignment-unit changes, dependency fields go to dependency tracking, the
        /// Stop field has its own path, and all other fields are stored as plain field changes.
        /// </summary>
        private void Application_ProjectBeforeTaskChange(Microsoft.Office.Interop.MSProject.Task tsk, Microsoft.Office.Interop.MSProject.PjField Field, object NewVal, ref bool Cancel)
        {
            try
            {
                if (CurrentProjectChanges == null)
                {
                    return;
                }

                if (tsk.UniqueID == 0)
                {
                    return;
                }

                if (_newTaskIsBeingAdded)
                {
                    return;
                }
                if (Settings.TaskFieldsToIgnore.Contains(MSPFieldHelper.GetCorrectedField(Field)))
                {
                    return;
                }
                // The comparison uses the corrected field and the text form of the new value, so
                // retyping an identical value records nothing.
                if (tsk.GetField(MSPFieldHelper.GetCorrectedField(Field)) == NewVal.ToString())
                {
                    return;
                }

                // Resource-name edits are handled before GetEditableTask, so they do not create a
                // ChangedPrjTask entry for the task.
                if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskResourceNames)
                {
                    TrackResourceNamesUnitsChange(tsk, NewVal.ToString());
                    return;
                }
                // Resource-initials edits are dropped without recording.
                if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskResourceInitials)
                {
                    return;
                }

                // GetEditableTask returns null only for a null task; for any untracked task it
                // creates and registers a ChangedPrjTask.
                var editableTask = GetEditableTask(tsk);
                if (editableTask == null)
                {
                    return;
                }

                if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskPredecessors)
                {
                    TrackChangedDependencies(editableTask, MSPDependencyDirection.Predecessor, Microsoft.Office.Interop.MSProject.PjField.pjTaskPredecessors, tsk, NewVal.ToString());
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskUniquePredecessors)
                {
                    TrackChangedDependencies(editableTask, MSPDependencyDirection.Predecessor, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniquePredecessors, tsk, NewVal.ToString());
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskSuccessors)
                {
                    TrackChangedDependencies(editableTask, MSPDependencyDirection.Successor, Microsoft.Office.Interop.MSProject.PjField.pjTaskSuccessors, tsk, NewVal.ToString());
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueSuccessors)
                {
                    TrackChangedDependencies(editableTask, MSPDependencyDirection.Successor, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueSuccessors, tsk, NewVal.ToString());
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjField.pjTaskStop)
                {
                    // Stop-date edits may instead be stored as an Actual Duration change; see
                    // TrackStopDateChange.
                    TrackStopDateChange(tsk, Field, NewVal, editableTask);                 
                }                               
                else
                {
                    TrackChangedTaskField(tsk, Field, NewVal.ToString(), editableTask);
                }
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// Records a pending assignment field edit. Assignments created in this session are first
        /// stored only as a pending number in CurrentProjectChanges.AddedAssignments. The first
        /// edit turns that entry into a full AddedPrjAssignment on its task and removes the pending
        /// entry. Other assignments reuse or create a ChangedPrjAssignment on tasks that allow
        /// changed children.
        /// </summary>
        private void Application_ProjectBeforeAssignmentChange(Microsoft.Office.Interop.MSProject.Assignment asg, Microsoft.Office.Interop.MSProject.PjAssignmentField Field, object NewVal, ref bool Cancel)
        {
            try
            {
                if (!Settings.RecordChangedAssignmentFields || asg.Task == null || _settings.AssignmentFieldsToIgnore.Contains(Field))
                {
                    return;
                }

                var fieldName = _mspHelper.Application.AssignmentFieldConstantToFieldName(Field);

                var changedAssignment = default(IEditablePrjAssignment);

                var existingEditTask = GetEditableTask(asg.Task);
                if (existingEditTask == null)
                {
                    return;
                }

                // AddedAssignments is keyed by this value, and Application_ProjectAssignmentNew
                // stores its keys after applying its own offset.
                var asgTrackingUID = asg.UniqueIDWithSeedValueAdded();
                // The promoted assignment keeps the change number given when it was created, so
                // its place in the sequence reflects the creation, not this first edit.
                if (CurrentProjectChanges.AddedAssignments.ContainsKey(asgTrackingUID) && !existingEditTask.AddedAssignments.ContainsKey(asgTrackingUID))
                {
                    var addedAssignment = AddedPrjAssignment.FromAssignment(asg, existingEditTask, Settings.ResourceTrackingUniqueIDField);
                    addedAssignment.ChangeNumber = CurrentProjectChanges.AddedAssignments[asgTrackingUID];
                    existingEditTask.AddedAssignments.Add(addedAssignment.NativeUniqueID, addedAssignment);
                    CurrentProjectChanges.AddedAssignments.Remove(asgTrackingUID);
                    changedAssignment = addedAssignment;
                }
                else
                {
                    if (existingEditTask.AddedAssignments.ContainsKey(asgTrackingUID))
                    {
                        changedAssignment = existingEditTask.AddedAssignments[asgTrackingUID];
                    }
                    // A ChangedPrjAssignment is only looked up or created when the task allows
                    // deleted and changed child changes. Otherwise, unless the assignment was
                    // added, nothing is recorded.
                    if (changedAssignment == null && existingEditTask.CanHaveDeletedAndChangedChildChanges)
                    {
                        if (existingEditTask.ChangedAssignments.ContainsKey(asgTrackingUID))
                        {
                            changedAssignment = existingEditTask.ChangedAssignments[asgTrackingUID];
                        }
                        if (changedAssignment == null)
                        {
                            var chgAsg = ChangedPrjAssignment.FromAssignment(asg, existingEditTask, Settings.ResourceTrackingUniqueIDField);
                            existingEditTask.ChangedAssignments.Add(chgAsg.NativeUniqueID, chgAsg);
                            changedAssignment = chgAsg;
                        }
                    }
                }
                if (changedAssignment == null)
                    return;

                // For an added assignment, changing its resource name or ID stores no field value;
                // the record is only flagged as changed.
                if (changedAssignment.ChangeType == TrackedChangeType.Added)
                {
                    if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentResourceName || Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentResourceID)
                    {
                        AfterChange();
                        return;
                    }
                }

                var valToStore = string.Empty;
                bool bValNewValue;

                // Values that parse as bool are tested first and stored as the Yes or No wording
                // from MSPLanguageHelper, whichever field they belong to.
                if (bool.TryParse(NewVal.ToString(), out bValNewValue))
                {                   
                    valToStore = MSPLanguageHelper.ConvertBoolToYesOrNo(bValNewValue);
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentWorkContour)
                {
                    valToStore = MSPAssignmentUtilities.ConvertWorkContourValueToString(int.Parse(NewVal.ToString()));
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentCostRateTable)
                {
                    valToStore = MSPAssignmentUtilities.ConvertCostRateTableValueToString(int.Parse(NewVal.ToString()));
                }                          
                else if (MSPAssignmentUtilities.IsAssignmentFieldPercent(Field) && Field != Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentAssignmentUnits)
                {
                    valToStore = ConvertNewAssignmentValueToPercentage(NewVal);
                }
                else if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentAssignmentUnits)
                {
                    valToStore = ConvertNewAssignmentUnitsLabel(NewVal, asg.ResourceType);
                }
                else if (MSPAssignmentUtilities.IsAssignmentFieldCost(Field))
                {
                    valToStore = ConvertNewAssignmentValueToCost(NewVal);
                }
                else if (MSPAssignmentUtilities.IsAssignmentFieldWork(Field))
                {
                    valToStore = ConverNewAssignmentValueToWork(NewVal, asg.ResourceType);
                }
                else
                {
                    valToStore = NewVal.ToString();
                }

                // A repeat edit of the same field only replaces CurrentValue, so the original
                // value captured on the first edit is kept. For example, 8h changed to 10h and
                // then to 12h is stored as original 8h and current 12h.
                ChangedFieldValue<IEditablePrjAssignment> changedField;
                if (changedAssignment.ChangedFieldValues.TryGetValue((int)Field, out changedField))
                {
                    changedField.CurrentValue = valToStore;
                }
                else
                {
                    var origValue = string.Empty;
                    // Added assignments get an empty original value. Changed assignments take the
                    // resource ID or name from the project resource matched by the assignment's
                    // recorded resource unique ID, and all other fields from the assignment
                    // itself.
                    if (changedAssignment.ChangeType == TrackedChangeType.Changed)
                    {
                        if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentResourceID)
                        {
                            origValue = _currentProject.Resources.UniqueID[changedAssignment.ResourceNativeUniqueID].ID.ToString();
                        }
                        else if (Field == Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentResourceName)
                        {
                            origValue = _currentProject.Resources.UniqueID[changedAssignment.ResourceNativeUniqueID].Name;
                        }
                        else
                        {
                            origValue = asg.GetField(Field);
                        }
                    }
                    changedField = ChangedFieldValue<IEditablePrjAssignment>.Create((int)Field, changedAssignment, origValue, valToStore);
                    changedAssignment.ChangedFieldValues.Add((int)Field, changedField);
                }
                // The change number is renewed on every edit, so an entry sorts by its latest
                // change.
                changedField.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;

                AfterChange();
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// Records an assignment about to be deleted on its task, keyed like the other assignment
        /// collections. It is stored only once per assignment and only for tasks that allow deleted
        /// children. AfterChange still runs when nothing was stored.
        /// </summary>
        private void Application_ProjectBeforeAssignmentDelete(Microsoft.Office.Interop.MSProject.Assignment asg, ref bool Cancel)
        {
            try
            {
                if (!Settings.RecordDeletedAssignments)
                {
                    return;
                }

                var asgUId = asg.UniqueIDWithSeedValueAdded();


                var existingEditTask = GetEditableTask(asg.Task);
                if (existingEditTask == null)
                {
                    return;
                }

                if (existingEditTask.CanHaveDeletedAndChangedChildChanges)
                {
                    if (existingEditTask.DeletedAssignments.ContainsKey(asgUId))
                    {
                        return;
                    }

                    var deletedAsg = DeletedPrjAssignment.FromAssignment(asg, existingEditTask, Settings.ResourceTrackingUniqueIDField);
                    deletedAsg.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                    existingEditTask.DeletedAssignments.Add(asgUId, deletedAsg);
                }
                AfterChange();
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }

        /// <summary>
        /// New assignments are not recorded in full here. Only their adjusted ID and a change
        /// number are remembered, and Application_ProjectBeforeAssignmentChange turns that entry
        /// into an AddedPrjAssignment on the first edit. Assignments created by a paste are not
        /// recorded.
        /// </summary>
        private void Application_ProjectAssignmentNew(Microsoft.Office.Interop.MSProject.Project pj, int ID)
        {
            try
            {
                if (!Settings.RecordAddedAssignments)
                    return;
                if (_tasksBeingAddedFromPaste)
                    return;
                var fixedID = ID;
                // IDs below 2097152 have 2097152 added, while larger IDs are kept. For example, 5
                // becomes 2097157 and 2097160 stays 2097160.
                if (ID / 2097152 < 1)
                {
                    fixedID = ID + 2097152;
                }

                // A second new-assignment event for the same adjusted ID is ignored, so the first
                // change number is kept.
                if (CurrentProjectChanges.AddedAssignments.ContainsKey(fixedID))
                {
                    return;
                }
                CurrentProjectChanges.AddedAssignments.Add(fixedID, 1 + CurrentProjectChanges.CurrentChangeNumber++);
                AfterChange();
            }
            catch (Exception ex)
            {
                HandleRecordingError(ex);
            }
        }
        #endregion

        /// <summary>
        /// Used by the recording handlers: it logs the message and stack trace, then tells the user
        /// where logs can be found. Recording stops only for the failed event.
        /// </summary>
        private void HandleRecordingError(Exception ex)
        {
            _logger.Log(ex.Message);
            _logger.Log(ex.StackTrace);
            MessageBox.Show("An error occurred while recording the change. See the log for details.\n\nThe folder containing logs can be opened by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu on the far right side of the BRASATEC Analysis Tools ribbon.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        #region Finder Methods

        /// <summary>
        /// Finds the tracked entry for a task, trying AddedTasks and then ChangedTasks by Unique ID
        /// string. Any other task gets a new ChangedPrjTask that is registered at once, so calling
        /// this marks a task as changed even if nothing else is stored afterwards.
        /// </summary>
        private IEditablePrjTask GetEditableTask(Microsoft.Office.Interop.MSProject.Task tsk)
        {
            if (tsk == null)
            {
                return null;
            }
            var tUID = tsk.UniqueID.ToString();
            AddedPrjTask addedTask;
            if (CurrentProjectChanges.AddedTasks.TryGetValue(tUID, out addedTask))
                return addedTask;

            ChangedPrjTask chgTask;
            if (CurrentProjectChanges.ChangedTasks.TryGetValue(tUID, out chgTask))
                return chgTask;

            var changedTask = TrackedPrjTask.FromTask(tsk, Settings.TrackingUniqueIDField, TrackedChangeType.Changed) as ChangedPrjTask;

            CurrentProjectChanges.ChangedTasks.Add(tUID, changedTask);
            return changedTask;
        }
        #endregion

        #region New Value Conversion Methods
        /// <summary>
        /// Work values are rounded to two decimals and get an "h" suffix only for work resources.
        /// For example, 7.5 for a work resource becomes "7.5h" and for a material resource "7.5";
        /// values that are not numbers are returned unchanged.
        /// </summary>
        private string ConverNewAssignmentValueToWork(object newVal, Microsoft.Office.Interop.MSProject.PjResourceTypes resType)
        {
            Double dNewVal;
            if (Double.TryParse(newVal.ToString(), out dNewVal))
            {
                var workUnit = resType == Microsoft.Office.Interop.MSProject.PjResourceTypes.pjResourceTypeWork ? "h" : string.Empty;
                return Math.Round(dNewVal, 2).ToString() + workUnit;
            }
            return newVal.ToString();
        }

        /// <summary>
        /// Numeric costs are formatted through the project's currency formatting; values that are
        /// not numbers pass through unchanged.
        /// </summary>
        private string ConvertNewAssignmentValueToCost(object newVal)
        {
            Double dNewVal;
            if (Double.TryParse(newVal.ToString(), out dNewVal))
            {
                return _currentProject.GetCurrencyString(dNewVal); 
            }
            return newVal.ToString();
        }

        /// <summary>
        /// Work resources show units as a whole percent using the current culture, so 0.5 becomes
        /// something like "50 %". Material resources show the value times 100, so 0.5 becomes "50".
        /// Other resource types and values that are not numbers keep their raw text.
        /// </summary>
        private string ConvertNewAssignmentUnitsLabel(object newVal, Microsoft.Office.Interop.MSProject.PjResourceTypes resType)
        {
            Double dNewVal;
            if (Double.TryParse(newVal.ToString(), out dNewVal))
            {
                if (resType == Microsoft.Office.Interop.MSProject.PjResourceTypes.pjResourceTypeWork)
                {
                    return dNewVal.ToString("P0");
                }
                else if (resType == Microsoft.Office.Interop.MSProject.PjResourceTypes.pjResourceTypeMaterial)
                {
                    return (dNewVal * 100).ToString();
                }
            }
            return newVal.ToString();
        }

        /// <summary>
        /// Numeric percent fields are formatted with ToFlexiblePercent(false); values that are not
        /// numbers keep their raw text.
        /// </summary>
        private string ConvertNewAssignmentValueToPercentage(object newVal)
        {
            Double dNewVal;
            if (Double.TryParse(newVal.ToString(), out dNewVal))
            {
                return dNewVal.ToFlexiblePercent(false);
            }
            return newVal.ToString();
        }

        #endregion

        #region Resource Name assignment tracking
        /// <summary>
        /// Compares old and new Resource Names text, split on the culture's list separator, as maps
        /// from resource name to its bracketed units. For each name present in both lists with
        /// different units, it finds the matching assignment and runs the assignment-change handler
        /// for Assignment Units. Names present in only one of the lists are not acted on here.
        /// </summary>
        private void TrackResourceNamesUnitsChange(Microsoft.Office.Interop.MSProject.Task tsk, string newResourceNames)
        {
            var listSep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            var origResNames = tsk.GetField(Microsoft.Office.Interop.MSProject.PjField.pjTaskResourceNames).Split(new string[] { listSep }, StringSplitOptions.None);
            var newResNames = newResourceNames.Split(new string[] { listSep }, StringSplitOptions.None);
            var origResDict = new Dictionary<string, string>();
            var newResDict = new Dictionary<string, string>();
            // Only the first occurrence of a resource name is kept when a name appears twice in
            // the list.
            foreach (var orn in origResNames)
            {
                var origResName = GetResourceNamePreBracketValue(orn);
                var origResVal = GetResourceNameBracketValue(orn);
                if (!origResDict.ContainsKey(origResName))
                    origResDict.Add(origResName, origResVal);
            }
            foreach (var nrn in newResNames)
            {
                var newResName = GetResourceNamePreBracketValue(nrn);
                var newResVal = GetResourceNameBracketValue(nrn);
                if (!newResDict.ContainsKey(newResName))
                    newResDict.Add(newResName, newResVal);
            }
            foreach (KeyValuePair<string, string> resKVP in newResDict)
            {
                string origres;
                if (origResDict.TryGetValue(resKVP.Key, out origres))
                {
                    if (origres != resKVP.Value)
                    {
                        // The assignment is matched by exact resource name, so a name not found
                        // among the task's assignments is skipped.
                        var asg = tsk.Assignments.ToArray().FirstOrDefault(x => { return x != null && x.ResourceName == resKVP.Key; });
                        if (asg != null)
                        {
                            // Handle logic for Assignment Changed event, where only the Assignment Units field was changed.
                            bool cancel = false;
                            // The bracket text, such as "50%", is passed as the new value, so the
                            // assignment handler's conversion and original-value capture apply.
                            Application_ProjectBeforeAssignmentChange(asg, Microsoft.Office.Interop.MSProject.PjAssignmentField.pjAssignmentAssignmentUnits, resKVP.Value, ref cancel);
                        }
                        continue;
                    }
                }
            }
        }

        /// <summary>
        /// Returns everything before the first '[', or the whole text when there is none. For
        /// example, "Welder[50%]" gives "Welder".
        /// </summary>
        private string GetResourceNamePreBracketValue(string resName)
        {
            var preBracketVal = resName;
            var bracketIndex = resName.IndexOf('[');
            if (bracketIndex < 0)
                return preBracketVal;
            return preBracketVal.Substring(0, bracketIndex);
        }

        /// <summary>
        /// Returns the text between the first '[' and the first ']' after it, or an empty string
        /// when they are missing or out of order. For example, "Welder[50%]" gives "50%".
        /// </summary>
        private string GetResourceNameBracketValue(string resName)
        {
            var bracketVal = string.Empty;
            var openBracketIndex = resName.IndexOf('[');
            var closeBracketIndex = resName.IndexOf(']');
            if (openBracketIndex >= 0 && closeBracketIndex > openBracketIndex)
            {
                bracketVal = resName.Substring(openBracketIndex + 1, closeBracketIndex - openBracketIndex - 1);
            }
            return bracketVal;

        }
        #endregion

        #region Misc. Tracking Methods
        /// <summary>
        /// Values that cannot be parsed as dates record nothing. Otherwise the scheduled finish is
        /// capped at the project status date. If the new date falls on that same day, the edit is
        /// treated as an actual-duration change and recorded only when the computed minutes differ
        /// from the current Actual Duration. Any other date is recorded as a normal Stop change.
        /// </summary>
        private void TrackStopDateChange(Microsoft.Office.Interop.MSProject.Task tsk, Microsoft.Office.Interop.MSProject.PjField Field, object NewVal, IEditablePrjTask editableTask)
        {
            DateTime newDate;
            if (DateTime.TryParse(NewVal.ToString(), out newDate))
            {
                var statusDate = CurrentProjectChanges.Project.ProjectStatusDate();
                var schedFinDateTime = tsk.ScheduledFinish > statusDate ? statusDate : (DateTime)tsk.ScheduledFinish;
                if (newDate.ToShortDateString() == schedFinDateTime.ToShortDateString())
                {
                    // Minutes between scheduled start and the capped finish are counted on the
                    // task's own calendar and written out in the unit used by the task's Duration
                    // field.
                    int taskCalendarMinutes = _mspHelper.Application.DateDifference((DateTime)tsk.ScheduledStart, schedFinDateTime, tsk.TaskCalendar());
                    if (taskCalendarMinutes != tsk.ActualDuration)
                    {
                        var actDur = MSPDurationUtilities.ConvertDurationMinutesToDurationString(taskCalendarMinutes, MSPDurationUtilities.GetDurationUnitType(tsk.GetField(Microsoft.Office.Interop.MSProject.PjField.pjTaskDuration)), CurrentProjectChanges.Project);
                        TrackChangedTaskField(tsk, Microsoft.Office.Interop.MSProject.PjField.pjTaskActualDuration, actDur, editableTask);
                    }                   
                } else
                {
                    TrackChangedTaskField(tsk, Field, NewVal.ToString(), editableTask);
                }
            }
        }

        /// <summary>
        /// Builds one baseline or interim snapshot and adds it to the matching list on the current
        /// record. It returns null when there is no record, when the event belongs to another
        /// project, or when the selected tasks cannot be read.
        /// </summary>
        private T TrackSnapshot<T>(Microsoft.Office.Interop.MSProject.Project pj, Microsoft.Office.Interop.MSProject.PjBaselines bl, bool Interim, Microsoft.Office.Interop.MSProject.PjSaveBaselineTo InterimTo, bool AllTasks, Microsoft.Office.Interop.MSProject.PjSaveBaselineFrom InterimCopy = Microsoft.Office.Interop.MSProject.PjSaveBaselineFrom.pjCopyCurrent)
                where T : TrackedSnapshot
        {
            if (CurrentProjectChanges == null)
            {
                return null;
            }

            if (CurrentProjectChanges.Project != pj)
            {
                return null;
            }

            var ssType = typeof(T);

            MSPSelectionOption selOp = AllTasks ? MSPSelectionOption.AllTasks : MSPSelectionOption.SelectedTasks;
            SnapshotType shotType = Interim ? SnapshotType.Interim : SnapshotType.Baseline;
            // The copy source only applies to interim plans; baselines always copy from the
            // current values. The target comes from the interim argument or is derived from the
            // baseline number.
            Microsoft.Office.Interop.MSProject.PjSaveBaselineFrom baseFrom = Interim ? InterimCopy : Microsoft.Office.Interop.MSProject.PjSaveBaselineFrom.pjCopyCurrent;
            Microsoft.Office.Interop.MSProject.PjSaveBaselineTo baseTo = Interim ? InterimTo : MSPApplicationUtilities.GetPjBaselineSaveToFromPjBaseline(bl);
            var snapshot = default(TrackedSnapshot);

            if (ssType == typeof(TrackedSetInterimPlan))
            {
                snapshot = new TrackedSetInterimPlan(shotType, baseFrom, baseTo, selOp);
            }
            else if (ssType == typeof(TrackedSetBaselinePlan))
            {
                snapshot = new TrackedSetBaselinePlan(shotType, baseTo, selOp);
            }
            else
            {
                // Any type other than the two checked above is built as a cleared interim plan.
                snapshot = new TrackedClearedInterimPlan(shotType, baseTo, selOp);
            }
            // The number is taken before the selection is read.
            snapshot.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;

            // Tracking IDs are listed only for selected-task snapshots; an all-tasks snapshot
            // stores no task list. GetTasksCollection is called with AllTasks false, so it always
            // reads the active selection.
            if (!AllTasks)
            {
                var tsks = GetTasksCollection(pj, AllTasks);

                if (tsks == null)
                {
                    return null;
                }
                foreach (Microsoft.Office.Interop.MSProject.Task tsk in tsks)
                {
                    if (tsk == null)
                        continue;
                    var tUID = tsk.UniqueID.ToString();
                    string trackUID;
                    AddedPrjTask existingAddTask;
                    // As with copying, tasks added in this session use their stored tracking ID,
                    // while others use the tracking field or a generated ID.
                    if (CurrentProjectChanges.AddedTasks.TryGetValue(tUID, out existingAddTask))
                    {
                        trackUID = existingAddTask.TrackingUniqueID;
                    }
                    else
                    {
                        trackUID = GetTrackingUniqueID(tsk, Settings.TrackingUniqueIDField);
                    }
                    snapshot.TrackingUniqueIDsSnapshotted.Add(trackUID);
                }
            }

            // The list is chosen by the snapshot's EventType rather than by T.
            if (snapshot.EventType == AcceptableChangeType.SetInterimPlan)
            {
                CurrentProjectChanges.SetInterimPlans.Add(snapshot as TrackedSetInterimPlan);
            }
            else if (snapshot.EventType == AcceptableChangeType.ClearedInterimPlan)
            {
                CurrentProjectChanges.ClearedInterimPlans.Add(snapshot as TrackedClearedInterimPlan);
            }
            else if (snapshot.EventType == AcceptableChangeType.SetBaselinePlan)
            {
                CurrentProjectChanges.SetBaselinePlans.Add(snapshot as TrackedSetBaselinePlan);
            }
            AfterChange();
            return snapshot as T;
        }

        /// <summary>
        /// Returns the whole task collection or the active selection's tasks, and null when reading
        /// them throws.
        /// </summary>
        private Microsoft.Office.Interop.MSProject.Tasks GetTasksCollection(Microsoft.Office.Interop.MSProject.Project pj, bool AllTasks)
        {
            try
            {
                if (AllTasks)
                {
                    return pj.Tasks;
                }
                else
                {
                    return _mspHelper.Application.ActiveSelection.Tasks;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Stores a task field change against the corrected field. The original value is captured
        /// only on the first change to that field, and later changes only update the current value.
        /// For example, Duration 5 days changed to 6 and then 7 is stored as original "5 days" and
        /// current "7 days".
        /// </summary>
        private void TrackChangedTaskField(Microsoft.Office.Interop.MSProject.Task tsk, Microsoft.Office.Interop.MSProject.PjField Field, string newVal, IEditablePrjTask changedTask)
        {
            if (!Settings.RecordChangedTaskFields)
            {
                return;
            }
            var correctedField = MSPFieldHelper.GetCorrectedField(Field);
            // Stops when field-change recording is off or the new text equals the current text of
            // the corrected field.
            if (tsk.GetField(correctedField).Equals(newVal))
            {
                return;
            }
            ChangedFieldValue<IEditablePrjTask> chgVal;
            changedTask.ChangedFieldValues.TryGetValue((int)correctedField, out chgVal);
            if (chgVal == null)
            {
                var origValue = string.Empty;
                origValue = tsk.GetField(correctedField);
                chgVal = ChangedFieldValue<IEditablePrjTask>.Create((int)correctedField, changedTask, origValue, newVal);
                changedTask.ChangedFieldValues.Add((int)correctedField, chgVal);
            }
            else
            {
                chgVal.CurrentValue = newVal.ToString();
            }
            // Renewed on every change, so the entry carries the number of its latest edit.
            chgVal.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;

            AfterChange();
        }

        #region Dependency Tracking
        /// <summary>
        /// Compares the task's current dependency field with the new text and records the
        /// differences in one direction. For example, old linked UIDs {3, 7} and new {7, 9} give 7
        /// as common (checked for type or lag changes), 3 as removed and 9 as added. Removals and
        /// changes are recorded only when the task allows deleted and changed children, while
        /// additions are always recorded.
        /// </summary>
        private void TrackChangedDependencies(IEditablePrjTask editableTask, MSPDependencyDirection depDir, Microsoft.Office.Interop.MSProject.PjField depField, Microsoft.Office.Interop.MSProject.Task tsk, string NewVal)
        {
            IDictionary<string, AddedPrjDependency> addedDeps;
            IDictionary<string, DeletedPrjDependency> deletedDeps;
            IDictionary<string, ChangedPrjDependency> changedDeps;
            GetTrackedDependencyLists(editableTask, depDir, out addedDeps, out deletedDeps, out changedDeps);

            // The flag is false for the Predecessors and Successors fields and true for their
            // unique-ID variants; it is passed to the parser for both the old and the new text.
            var depIncludesType = depField != Microsoft.Office.Interop.MSProject.PjField.pjTaskPredecessors && depField != Microsoft.Office.Interop.MSProject.PjField.pjTaskSuccessors;
            // Both lists are parsed against the same project and keyed by the linked task's UID,
            // so a link is matched by the task it points to, not by its text.
            var deps = DependencyInfo.FromDependenciesString(tsk.GetField(depField), depIncludesType, _currentProject).OrderBy(d => d.UID).ToArray();
            var replDeps = DependencyInfo.FromDependenciesString(NewVal, depIncludesType, _currentProject).OrderBy(d => d.UID).ToArray();

            var oldDepsDict = deps.ToDictionary(d => d.UID);
            var newDepsDict = replDeps.ToDictionary(d => d.UID);

            var oldUids = oldDepsDict.Keys.ToList();
            var newUids = newDepsDict.Keys.ToList();

            var commonUids = oldUids.Intersect(newUids);
            var onlyOldUids = oldUids.Except(newUids);
            var onlyNewUids = newUids.Except(oldUids);

            if (editableTask.CanHaveDeletedAndChangedChildChanges)
            {
                foreach (var uid in commonUids)
                {
                    var origUIDStr = uid.ToString();
                    var oldDep = oldDepsDict[uid];
                    var newDep = newDepsDict[uid];
                    IEditablePrjDependency chgdDep = null;
                    // A link added earlier in this session just takes the new type and lag, so it
                    // stays recorded as an addition instead of also becoming a change.
                    if (addedDeps.ContainsKey(origUIDStr))
                    {
                        chgdDep = addedDeps[origUIDStr];
                        chgdDep.CurrentType = newDep.Type;
                        chgdDep.CurrentLagString = newDep.LagString;
                    }
                    else if (changedDeps != null)
                    {
                        if (changedDeps.ContainsKey(origUIDStr))
                        {
                            chgdDep = changedDeps[origUIDStr];
                            chgdDep.CurrentType = newDep.Type;
                            chgdDep.CurrentLagString = newDep.LagString;
                        }
                        else if (newDep.Type != oldDep.Type || newDep.LagString != oldDep.LagString)
                        {
                            // A new change entry is created only when type or lag really differ.
                            // The linked task's tracking ID comes from its AddedPrjTask if it was
                            // added this session, and otherwise from the project's tracking field.
                            AddedPrjTask pred;
                            if (CurrentProjectChanges.AddedTasks.TryGetValue(uid.ToString(), out pred))
                            {
                                chgdDep = ChangedPrjDependency.FromDependencyInfo(oldDep, newDep, editableTask, pred.TrackingUniqueID, depDir);
                            }
                            else
                            {
                                chgdDep = ChangedPrjDependency.FromDependencyInfo(oldDep, newDep, editableTask, _currentProject, Settings.TrackingUniqueIDField, depDir);
                            }
                            changedDeps.Add(chgdDep.NativeUniqueID.ToString(), chgdDep as ChangedPrjDependency);

                        }
                    }
                    // Both updated and newly created entries get a fresh change number; unchanged
                    // common links get none.
                    if (chgdDep != null)
                    {
                        chgdDep.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                    }
                }

                // Pasted added tasks and all changed tasks are searched for a deletion already
                // recorded from the other end of the same link.
                var addedTasks = new List<IEditablePrjTask>();
                addedTasks.AddRange(CurrentProjectChanges.AddedTasks.Values.Where(x => x.AddedFromPaste));
                addedTasks.AddRange(CurrentProjectChanges.ChangedTasks.Values);

                // Removed links already recorded as deleted are skipped, so repeated events do not
                // duplicate them.
                foreach (var uid in onlyOldUids)
                {
                    if (deletedDeps.ContainsKey(uid.ToString()))
                    {
                        continue;
                    }
                    // A predecessor removal is skipped when the linked task has already recorded
                    // this task as a deleted successor, and a successor removal is skipped in the
                    // mirrored case. This keeps each link deletion recorded once, from one side.
                    var oldDepIsPartOfSummaryTaskMove = false;
                    foreach (var msTask in addedTasks)
                    {
                        if (depDir == MSPDependencyDirection.Predecessor)
                        {
                            DeletedPrjDependency delSucc;
                            if (msTask.DeletedSuccessors.TryGetValue(editableTask.NativeUniqueID.ToString(), out delSucc))
                            {
                                if (delSucc.Parent.NativeUniqueID == uid)
                                {
                                    oldDepIsPartOfSummaryTaskMove = true;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            DeletedPrjDependency delPred;
                            if (msTask.DeletedPredecessors.TryGetValue(editableTask.NativeUniqueID.ToString(), out delPred))
                            {
                                if (delPred.Parent.NativeUniqueID == uid)
                                {
                                    oldDepIsPartOfSummaryTaskMove = true;
                                    break;
                                }
                            }
                        }
                    }
                    if (oldDepIsPartOfSummaryTaskMove)
                    {
                        continue;
                    }
                    var origDep = oldDepsDict[uid];
                    DeletedPrjDependency deletedDep;
                    AddedPrjTask addedPred;
                    // Links to tasks added this session are identified by the tracking ID stored
                    // on the AddedPrjTask; others go through the project and the field chosen by
                    // GetTrackingUIDField.
                    if (CurrentProjectChanges.AddedTasks.TryGetValue(uid.ToString(), out addedPred))
                    {
                        deletedDep = DeletedPrjDependency.FromDependencyInfo(uid, addedPred.TrackingUniqueID, editableTask, depDir);
                    }
                    else
                    {
                        var uidField = GetTrackingUIDField(uid.ToString());
                        deletedDep = DeletedPrjDependency.FromDependencyInfo(origDep, _currentProject, uidField, editableTask, depDir);
                    }
                    deletedDep.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                    deletedDeps.Add(deletedDep.NativeUniqueID.ToString(), deletedDep);
                }
            }

            // New links already recorded as added are skipped; the rest are recorded with a fresh
            // change number.
            foreach (var uid in onlyNewUids)
            {
                var origUIDStr = uid.ToString();
                if (!addedDeps.ContainsKey(origUIDStr))
                {
                    var newDep = newDepsDict[uid];
                    AddedPrjDependency addedDep;
                    AddedPrjTask addedPred;
                    if (CurrentProjectChanges.AddedTasks.TryGetValue(uid.ToString(), out addedPred))
                    {
                        addedDep = AddedPrjDependency.FromDependencyInfo(newDep, addedPred.TrackingUniqueID, editableTask, depDir);
                    }
                    else
                    {
                        var uidField = GetTrackingUIDField(uid.ToString());
                        addedDep = AddedPrjDependency.FromDependencyInfo(newDep, _currentProject, uidField, editableTask, depDir);
                    }
                    addedDep.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
                    addedDeps.Add(addedDep.NativeUniqueID.ToString(), addedDep);
                }
            }

            AfterChange();
        }

        /// <summary>
        /// Selects the predecessor or successor dictionaries of the tracked task, so
        /// TrackChangedDependencies can handle both directions with one body.
        /// </summary>
        private void GetTrackedDependencyLists(IEditablePrjTask changedTask, MSPDependencyDirection depDir, out IDictionary<string, AddedPrjDependency> addedDeps, out IDictionary<string, DeletedPrjDependency> deletedDeps, out IDictionary<string, ChangedPrjDependency> changedDeps)
        {
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                addedDeps = changedTask.AddedPredecessors;
                deletedDeps = changedTask.DeletedPredecessors;
                changedDeps = changedTask.ChangedPredecessors;
            }
            else
            {
                addedDeps = changedTask.AddedSuccessors;
                deletedDeps = changedTask.DeletedSuccessors;
                changedDeps = changedTask.ChangedSuccessors;
            }
        }

        /// <summary>
        /// Gets the field used to store the tracking UID for a task. If the task was added since change recording was turned on, the 
        /// Task UID field will be returned. Otherwise our tracking UID field will return.
        /// </summary>
        /// <param name="uid">A Task's UID.</param>
        /// <returns>Either Task UID or our tracking UID field.</returns>
        private Microsoft.Office.Interop.MSProject.PjField GetTrackingUIDField(string uid)
        {
            Microsoft.Office.Interop.MSProject.PjField uidField = Settings.TrackingUniqueIDField;
            HashSet<string> addedUIDs = new HashSet<string>();
            addedUIDs = new HashSet<string>(CurrentProjectChanges.AddedTasks.Keys);
            // For example, with AddedTasks holding keys "12" and "15", uid "15" gives
            // pjTaskUniqueID and uid "20" gives the settings field.
            if (addedUIDs.Count > 0 && addedUIDs.Contains(uid))
            {
                uidField = Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID;
            }

            return uidField;
        }
        #endregion

        #region Summary Task Move Tracking Methods
        /// <summary>
        /// Records a dependency created by program code rather than a field edit. It builds an
        /// AddedPrjDependency from the model and stores it under the predecessor or successor list
        /// the model names. Only the RecordAddedDependencies setting gates it; recording state is
        /// not checked here.
        /// </summary>
        private void OnDependencyAddedViaCode(AddedDependencyModel addedDependencyInfo)
        {
            if (!Settings.RecordAddedDependencies)
            {
                return;
            }

            var prj = addedDependencyInfo.MainTask.ProjectObject();
            var editableTask = GetEditableTask(addedDependencyInfo.MainTask);
            if (editableTask == null)
            {
                return;
            }
            var addedDependency = AddedPrjDependency.FromDependencyInfo(new DependencyInfo { UID = addedDependencyInfo.DependencyTask.UniqueID, Type = addedDependencyInfo.DependencyType, LagString = addedDependencyInfo.LagString }, prj, Settings.TrackingUniqueIDField, editableTask, addedDependencyInfo.DependencyCategory);
            addedDependency.ChangeNumber = 1 + CurrentProjectChanges.CurrentChangeNumber++;
            if (addedDependencyInfo.DependencyCategory == MSPDependencyDirection.Predecessor)
            {
                editableTask.AddedPredecessors.Add(addedDependency.NativeUniqueID.ToString(), addedDependency);
            }
            else
            {
                editableTask.AddedSuccessors.Add(addedDependency.NativeUniqueID.ToString(), addedDependency);
            }
            AfterChange();                        
        }
        #endregion
        #endregion

        /// <summary>
        /// Common end of every recorded change: it marks the current record as needing download and
        /// raises AfterChangeRecorded. CurrentProjectChanges must be non-null.
        /// </summary>
        private void AfterChange()
        {
            CurrentProjectChanges.ChangesNeedToBeDownloaded = true;
            OnAfterChangeRecorded();
        }

        /// <summary>
        /// Returns an empty string for a null task and the tracking field's value when it has one.
        /// A blank field gives an ID made of the two-digit year, then month, day, hour, minute and
        /// second without padding, then "_" and the task's Unique ID.
        /// </summary>
        public static string GetTrackingUniqueID(Microsoft.Office.Interop.MSProject.Task t, Microsoft.Office.Interop.MSProject.PjField trackingUIDField)
        {
            if (t == null)
            {
                return string.Empty;
            }
            var trackUID = t.GetField(trackingUIDField);
            if (string.IsNullOrWhiteSpace(trackUID))
            {
                var randomPrefix = $"{DateTime.Now.ToString("yy")}{DateTime.Now.Month}{DateTime.Now.Day}{DateTime.Now.Hour}{DateTime.Now.Minute}{DateTime.Now.Second}";
                return $"{randomPrefix}_{t.UniqueID}";
            }
            return trackUID;
        }

        /// <summary>
        /// Builds the "Exports/Tracked Changes" folder under the application's user data directory,
        /// creating it if it is missing, and returns it.
        /// </summary>
        public static io.DirectoryInfo GetTCSFileOutputDirectory(IAldeTix brasatecApp)
        {
            var outputDir = new io.DirectoryInfo(System.IO.Path.Combine(brasatecApp.SSIUserAppDataDirectory, "Exports", "Tracked Changes"));
            if (!outputDir.Exists)
            {
                outputDir.Create();
            }
            return outputDir;
        }
    }
}
