/*
 * Steps through a list of tracked changes one at a time, shows each one's task in Microsoft
 * Project, and lets the user accept it inside a Project undo transaction. OnNavigatedTo loads the
 * change list and sets CurrentChange. Setting CurrentChange fires
 * SingleChangeImportViewModel_PropertyChanged, which resets the display flags, selects or filters
 * tasks and lists unaccepted prerequisite changes. Every navigation command ends in GotoChange,
 * which only assigns CurrentChange. Each accept records its transaction GUID in _undoDictionary,
 * so Application_OnUndoOrRedo can flip that change's Accepted flag when Project undoes or redoes
 * the transaction.
 */
using Exception = System.Exception;
using FontAwesome.WPF;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Common;
using Prism.Mvvm;
using Prism.Regions;
using MibeTra.Models;
using MibeTra.WinFormHosts;
using TalteRo;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Threading;
using MessageBox = System.Windows.Forms.MessageBox;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterSingleChangePageViewModel : BRASATECChangeImporterViewModelBase, INavigationAware, IDisposable
    {
        /// <summary>
        /// The change being shown. Prism's SetProperty raises PropertyChanged only when the value
        /// differs, so assigning the item already shown does not refresh the page.
        /// </summary>
        public TrackedChangeHierarchicalItem CurrentChange
        {
            get => _currentChange;
            set => SetProperty(ref _currentChange, value);
        }

        /// <summary>
        /// Tracking unique ID shown for the change's task. It is set by the CurrentChange handler
        /// and again after an added task is accepted.
        /// </summary>
        public string ChangedTask
        {
            get => _changedTask;
            set => SetProperty(ref _changedTask, value);
        }

        public string IndexMessage
        {
            get => _indexMessage;
            set => SetProperty(ref _indexMessage, value);
        }

        /// <summary>
        /// Count of items that carry a tracked change, set in OnNavigatedTo and used as the "of"
        /// part of IndexMessage.
        /// </summary>
        public int MaxIndex
        {
            get => _maxIndex;
            set => SetProperty(ref _maxIndex, value);
        }

        /// <summary>
        /// One-based position of CurrentChange in the sorted change list.
        /// </summary>
        public int CurrentIndex
        {
            get => _currentIndex;
            set => SetProperty(ref _currentIndex, value);
        }

        /// <summary>
        /// Editable text form of CurrentIndex. When it changes and parses as an integer, the
        /// handler jumps to that one-based position; non-numeric text is ignored.
        /// </summary>
        public string CurrentIndexString
        {
            get => _currentIndexString;
            set => SetProperty(ref _currentIndexString, value);
        }

        /// <summary>
        /// Gates AcceptChangeCommand through CanExecuteAcceptChangeCommand. It is false while an
        /// accept runs and when the change depends on unaccepted added items.
        /// </summary>
        public bool CanAcceptChange
        {
            get => _canAcceptChange;
            set => SetProperty(ref _canAcceptChange, value);
        }

        /// <summary>
        /// Set only when the shown tracking ID parses as a GUID.
        /// </summary>
        public bool ShowAddedTaskToolTip
        {
            get => _showAddedTaskToolTip;
            set => SetProperty(ref _showAddedTaskToolTip, value);
        }

        /// <summary>
        /// False for snapshot changes, which are not tied to a single task, so no task is selected
        /// for them.
        /// </summary>
        public bool ShowTask
        {
            get => _showTask;
            set => SetProperty(ref _showTask, value);
        }

        public bool ShowNormalChangeDescription
        {
            get => _showNormalChangeDescription;
            set => SetProperty(ref _showNormalChangeDescription, value);
        }

        /// <summary>
        /// The snapshot's change message with the text "Selected Tasks" removed, used in place of
        /// the normal description.
        /// </summary>
        public string SelectedTasksSnapshotChangeDescriptionBeginning
        {
            get => _snapshotChangeDescriptionBeginning;
            set => SetProperty(ref _snapshotChangeDescriptionBeginning, value);
        }

        /// <summary>
        /// One entry per unaccepted item the current change depends on; each entry carries the
        /// zero-based list position used to jump there.
        /// </summary>
        public ObservableCollection<ChangeContingencyMessage> ChangeContingencyMessages
        {
            get => _changeContingencyMessages;
            set => SetProperty(ref _changeContingencyMessages, value);
        }

        public bool ShowContingencies
        {
            get => _showContingencies;
            set => SetProperty(ref _showContingencies, value);
        }

        /// <summary>
        /// Zero-based list position that GotoContingencyIndexCommand jumps to.
        /// </summary>
        public int ContingencyIndex
        {
            get => _contingencyIndex;
            set => SetProperty(ref _contingencyIndex, value);
        }

        /// <summary>
        /// Receives the label, GUID and undo flag of a Project undo or redo. Only GUIDs recorded by
        /// ExecuteAcceptChangeCommand are acted on: undo marks the change unaccepted, redo marks it
        /// accepted again. Other transactions are ignored.
        /// </summary>
        private void Application_OnUndoOrRedo(string bstrLabel, string bstrGUID, bool fUndo)
        {
            if (_undoDictionary.ContainsKey(bstrGUID))
            {
                var change = _undoDictionary[bstrGUID];

                if (fUndo)
                {
                    change.Accepted = false;
                    return;
                }

                change.Accepted = true;
            };
        }

        /// <summary>
        /// Handles two properties: CurrentChange refreshes the whole page for the new change, and
        /// CurrentIndexString moves to the typed position.
        /// </summary>
        private void SingleChangeImportViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(CurrentChange))
            {
                // The handler is detached while it sets other properties (including
                // CurrentIndexString) so those assignments do not re-enter it. It is attached
                // again at the end.
                PropertyChanged -= SingleChangeImportViewModel_PropertyChanged;
                // When the previous change was a selected-tasks snapshot, its task filter is
                // cleared with ShowAll before the next change is shown.
                if(_priorChange != null && _priorChange.TrackedChange.NodeType == TrackedChangeNodeType.Snapshot &&
                    ((ITrackedSnapshot)_priorChange.TrackedChange).ForType == MSPSelectionOption.SelectedTasks)
                {
                    _mspHelper.Application.ActiveProject.ShowAll();
                }
                // All display flags go back to their defaults for every change and are then
                // narrowed by the change type below.
                ShowTask = true;
                CanAcceptChange = true;
                ShowContingencies = false;
                ShowAddedTaskToolTip = false;
                ShowNormalChangeDescription = true;
                ChangeContingencyMessages.Clear();


                // newTaskUniqueID is the ID shown to the user; useForTaskUniqueID is the task
                // selected in Project. The two differ only for an added task that is not yet
                // accepted.
                string newTaskUniqueID = string.Empty;
                string useForTaskUniqueID = string.Empty;

                if (CurrentChange.TrackedChange is DeletedPrjTask deletedTask)
                {
                    useForTaskUniqueID = newTaskUniqueID = deletedTask.TrackingUniqueID;
                }
                else if(CurrentChange.TrackedChange is AddedPrjTask addedTask)
                {
                    newTaskUniqueID = addedTask.TrackingUniqueID;
                    if(!addedTask.Accepted)
                    {
                        // An unaccepted added task has no Project task of its own yet, so the task
                        // recorded above it is selected instead.
                        useForTaskUniqueID = addedTask.AboveTrackingUniqueID;
                    }
                    else
                    {
                        useForTaskUniqueID = addedTask.TrackingUniqueID;
                    }
                }
                else if (CurrentChange.TrackedChange is IChildTrackedChange<IEditablePrjTask> trackedChange)
                {
                    // Field and dependency changes belong to a task, so the parent task's ID is
                    // used for both display and selection.
                    newTaskUniqueID = useForTaskUniqueID = trackedChange.Parent.TrackingUniqueID;
                }
                else if (CurrentChange.TrackedChange is IChildTrackedChange<IEditablePrjAssignment> trackedAssignmentChange)
                {
                    // Assignment changes sit one level deeper: the assignment's parent's parent is
                    // the task.
                    newTaskUniqueID = useForTaskUniqueID = trackedAssignmentChange.Parent.Parent.TrackingUniqueID;
                }
                else if (CurrentChange.TrackedChange is ITrackedSnapshot trackedSnapshot)
                {
                    ShowTask = false;
                    if(trackedSnapshot.ForType == MSPSelectionOption.SelectedTasks)
                    {
                        Project activeMSProject = _mspHelper.Application.ActiveProject;
                        // A normal task view is applied first so that the filter and SelectAll
                        // below act on tasks.
                        if (!activeMSProject.IsActiveViewANormalTaskView())
                        {
                            activeMSProject.ApplyFirstNormalTaskView();
                        }

                        if (trackedSnapshot.ForType == MSPSelectionOption.SelectedTasks)
                        {
                            ShowNormalChangeDescription = false;
                            SelectedTasksSnapshotChangeDescriptionBeginning = trackedSnapshot.ChangeMessage.Replace("Selected Tasks", string.Empty);
                            // Only the snapshotted tasks that exist in the project are filtered
                            // and selected. If none are found, the view is left unfiltered.
                            List<string> uniqueIDs = _changeImporter.GetSnapshottedTrackingUniqueIdsInProject(trackedSnapshot);
                            if (uniqueIDs.Count != 0)
                            {
                                MSPViewUtilities.FilterTaskViewForUniqueValues(_mspHelper.Application, _changeImporter.Settings.TrackingUniqueIDField, uniqueIDs, true);
                                _mspHelper.Application.SelectAll();
                            }
                        }
                    }
                }

                // Changes that depend on added items list every unaccepted dependency. For
                // example, a dependency at list index 4 gives "Change #5 must be accepted" with
                // ContingencyIndex 4, since GotoChange(int) takes zero-based positions.
                if(CurrentChange.TrackedChange is IPossibilyContingentOnAddedItems unacceptedUnfinishedChange)
                {
                    CanAcceptChange = unacceptedUnfinishedChange.CanAccept;
                    if(!CanAcceptChange)
                    {
                        var unacceptedChanges = unacceptedUnfinishedChange.Contingencies
                            .Where(x => !x.Accepted);

                        foreach (IAcceptableAddedItem contingentChange in unacceptedChanges)
                        {
                            var contingentIndex = 0;
                            var contingencyMessage = string.Empty;
                            var treeItemItem = _changesHieracrchy
                                .Where(x => x.TrackedChange == contingentChange)
                                .FirstOrDefault();

                            contingentIndex = _changesHieracrchy.IndexOf(treeItemItem);

                            contingencyMessage = $"Change #{contingentIndex + 1} must be accepted";

                            ChangeContingencyMessages.Add(new ChangeContingencyMessage { Message = contingencyMessage, ContingencyIndex = contingentIndex });

                            ShowContingencies = true;
                        }
                    }
                }
               

                // Selection and the shown ID apply only to task-based changes. A null from
                // GetTaskFromTrackingUID leaves the selection unchanged.
                if (ShowTask)
                {
                    Task taskinfo = _changeImporter.GetTaskFromTrackingUID(useForTaskUniqueID);
                    if (taskinfo != null)
                    {
                        taskinfo.Select();
                    }


                    ChangedTask = newTaskUniqueID;
                    bool isValidGuid = Guid.TryParse(newTaskUniqueID, out Guid results);
                    if (isValidGuid)
                    {
                        ShowAddedTaskToolTip = true;
                    }
                }

                // IndexOf is zero-based, so the third item gives CurrentIndex 3 and "Change 3 of
                // 10" when MaxIndex is 10.
                CurrentIndex = _changesHieracrchy.IndexOf(CurrentChange) + 1;
                CurrentIndexString = CurrentIndex.ToString();
                IndexMessage = $"Change {CurrentIndex} of {MaxIndex}";
                // Remembered so that the next change can clear a selected-tasks snapshot filter.
                _priorChange = CurrentChange;
                PropertyChanged += SingleChangeImportViewModel_PropertyChanged;
            }

            // Typing "5" calls GotoChange(4). Positions outside the list are ignored by
            // GotoChange(int).
            if (e.PropertyName == nameof(CurrentIndexString))
            {
                if (int.TryParse(CurrentIndexString, out int results))
                {
                    GotoChange(results -1);
                }
            }
        }

        /// <summary>
        /// Created on first access. Its CanExecute reads CanAcceptChange.
        /// </summary>
        public DelegateCommand AcceptChangeCommand =>
            _acceptChangeCommand ?? (_acceptChangeCommand = new DelegateCommand(ExecuteAcceptChangeCommand, CanExecuteAcceptChangeCommand));

        /// <summary>
        /// Dispatches on the change's runtime type. Each branch wraps one importer call in an undo
        /// transaction whose label describes the change and whose GUID is shared with
        /// _undoDictionary. Project's screen optimization is turned on for the whole attempt and is
        /// always turned off again in finally.
        /// </summary>
        void ExecuteAcceptChangeCommand()
        {
            IsBusy = true;
            CanAcceptChange = false;
            AttemptedAcceptedChangeResult result = null;
            _mspHelper.Optimizer.OptimizeStart();
            try
            {
                // A fresh GUID per accept lets undo and redo find exactly this change, and keeps
                // the dictionary key unique.
                var transactionGUID = Guid.NewGuid().ToString();


                // Deleted tasks are tested before the IAcceptableTrackedChange branch; every other
                // change type is handled only inside that branch.
                if (CurrentChange.TrackedChange is DeletedPrjTask deletedTask)
                {
                    _mspHelper.Application.OpenUndoTransaction($"Deleted {deletedTask.TrackingUniqueID}", transactionGUID);
                    result = _changeImporter.AcceptDeletedTask(deletedTask);
                    _mspHelper.Application.CloseUndoTransaction();
                }
                else if (CurrentChange.TrackedChange is IAcceptableTrackedChange unknownType)
                {
                    if(unknownType is AddedPrjTask addedTask)
                    {
                        // The ID before acceptance is kept because UpdateChangesAfterAddedTask
                        // needs it alongside the task, whose TrackingUniqueID is read again after
                        // the call.
                        var oldTrackingUID = addedTask.TrackingUniqueID;
                        _mspHelper.Application.OpenUndoTransaction($"Added {addedTask.TrackingUniqueID}", transactionGUID);
                        result = _changeImporter.AcceptAddedTask(addedTask);
                        _mspHelper.Application.CloseUndoTransaction();
                        if (result.Success)
                        {
                            ChangedTask = addedTask.TrackingUniqueID;
                            ShowAddedTaskToolTip = false;

                            // Every tracked change in the list is handed over so that references
                            // to the old ID can be updated. Every item's description is then
                            // refreshed, and the added task's tree item takes the task's name.
                            List<IAcceptableTrackedChange> acceptableChanges = _changesHieracrchy
                                .Where(x => x.HasTrackedChange)
                                .Select(x => x.TrackedChange)
                                .ToList();
                            _changeImporter.UpdateChangesAfterAddedTask(acceptableChanges, addedTask, oldTrackingUID);
                            _changesHieracrchy.ForEach(x => x.RefreshChangeDescription());

                            TrackedChangeHierarchicalItem treeItem  = _changesHieracrchy
                                .Where(x => x.TrackedChange == addedTask)
                                .FirstOrDefault();

                            treeItem.Name = addedTask.Name;
                        }
                    }
                    else if(CurrentChange.TrackedChange is IChangedFieldValue changedField)
                    {
                        _mspHelper.Application.OpenUndoTransaction($"Changed field value", transactionGUID);
                        result = _changeImporter.AcceptChangedField(changedField);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if(CurrentChange.TrackedChange is DeletedPrjDependency deletedDep)
                    {
                        // The undo label names the dependency direction, predecessor or successor,
                        // relative to the parent task.
                        string dependecyActionMessage;
                        if(deletedDep.Direction == MSPDependencyDirection.Predecessor)
                        {
                            dependecyActionMessage = $"Deleted {deletedDep.TrackingUniqueID} as predecessor to {deletedDep.Parent.TrackingUniqueID}";
                        }
                        else
                        {
                            dependecyActionMessage = $"Deleted {deletedDep.TrackingUniqueID} as successor to {deletedDep.Parent.TrackingUniqueID}";
                        }

                        _mspHelper.Application.OpenUndoTransaction(dependecyActionMessage, transactionGUID);
                        result = _changeImporter.AcceptDeletedDependency(deletedDep);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if (CurrentChange.TrackedChange is AddedPrjDependency addedDep)
                    {
                        string dependecyActionMessage;
                        if (addedDep.Direction == MSPDependencyDirection.Predecessor)
                        {
                            dependecyActionMessage = $"Added {addedDep.TrackingUniqueID} as predecessor to {addedDep.Parent.TrackingUniqueID}";
                        }
                        else
                        {
                            dependecyActionMessage = $"Added {addedDep.TrackingUniqueID} as successor to {addedDep.Parent.TrackingUniqueID}";
                        }

                        _mspHelper.Application.OpenUndoTransaction(dependecyActionMessage, transactionGUID);
                        result = _changeImporter.AcceptAddedDependency(addedDep);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if (CurrentChange.TrackedChange is ChangedPrjDependency changedDep)
                    {
                        string dependecyActionMessage;
                        if (changedDep.Direction == MSPDependencyDirection.Predecessor)
                        {
                            dependecyActionMessage = $"Changed predecessor {changedDep.TrackingUniqueID} on {changedDep.Parent.TrackingUniqueID}";
                        }
                        else
                        {
                            dependecyActionMessage = $"Changed successor {changedDep.TrackingUniqueID} on {changedDep.Parent.TrackingUniqueID}";
                        }

                        _mspHelper.Application.OpenUndoTransaction(dependecyActionMessage, transactionGUID);
                        result = _changeImporter.AcceptChangedDependency(changedDep);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if (CurrentChange.TrackedChange is AddedPrjAssignment addedAssignment)
                    {
                        _mspHelper.Application.OpenUndoTransaction($"Added {addedAssignment.ResourceName} as assignment", transactionGUID);
                        result = _changeImporter.AcceptAddedAssignment(addedAssignment);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if (CurrentChange.TrackedChange is DeletedPrjAssignment deletedAssignment)
                    {
                        _mspHelper.Application.OpenUndoTransaction($"Deleted {deletedAssignment.ResourceName} assignment", transactionGUID);
                        result = _changeImporter.AcceptDeletedAssignment(deletedAssignment);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                    else if (CurrentChange.TrackedChange is ITrackedSnapshot snapshot)
                    {
                        _mspHelper.Application.OpenUndoTransaction($"{snapshot.SnapshotAction} {snapshot.SnapshotType} Plan", transactionGUID);
                        result = _changeImporter.AcceptTrackedSnapshot(snapshot, true);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                }

                // Reached only when no exception was thrown. Registration lets a later undo or
                // redo of this transaction update Accepted.
                _undoDictionary.Add(transactionGUID, CurrentChange.TrackedChange);
            }
            catch (Exception ex)
            {
                // Closes the undo transaction that the failing branch opened before the error is
                // logged and reported.
                _mspHelper.Application.CloseUndoTransaction();
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured when attempting to make this change. See the error log for details.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Always pairs with OptimizeStart, whether the accept succeeded or threw.
                _mspHelper.Optimizer.OptimizeEnd();
            }

            // The importer's message is shown when the change is still unaccepted. result stays
            // null when an exception is thrown before an importer call returns, so no second box
            // follows the error box.
            if(!CurrentChange.TrackedChange.Accepted && result != null)
            {
                MessageBox.Show(result.Message, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Re-enables accepting and refreshes the status text even after a failure.
            CanAcceptChange = true;
            IsBusy = false;
            CurrentChange.RefreshChangeStatusMessage();
        }

        /// <summary>
        /// Walks every other tracked change and repoints references to the added task's old
        /// tracking ID: added tasks placed below it, task field changes on it, and dependencies
        /// that target it or belong to it.
        /// </summary>
        private void UpdateChangesWithAddedTask(AddedPrjTask addedTask, string oldTrackingUID)
        {
            foreach (IAcceptableTrackedChange item in _changesHieracrchy.Where(x => x.HasTrackedChange && x.TrackedChange != addedTask).Select(x=> x.TrackedChange).ToList())
            {
                if (item is AddedPrjTask addTask)
                {
                    if (addTask.AboveTrackingUniqueID == oldTrackingUID)
                    {
                        addTask.AboveTrackingUniqueID = addedTask.TrackingUniqueID;
                    }
                }
                else if (item is ChangedFieldValue<IEditablePrjTask> editedField)
                {
                    if (editedField.Parent.TrackingUniqueID == oldTrackingUID)
                    {
                        editedField.Parent = addedTask;
                    }
                }
                else if (item is ITrackedPrjDependency dependency)
                {
                    if (dependency.TrackingUniqueID == oldTrackingUID)
                    {
                        // A dependency that points at the old ID takes both the native and the
                        // tracking unique ID of the accepted task.
                        dependency.UpdateUniqueIDs(addedTask.NativeUniqueID, addedTask.TrackingUniqueID);
                    }
                    if (dependency.Parent.TrackingUniqueID == oldTrackingUID)
                    {
                        dependency.Parent = addedTask;
                    }
                }
            }
        }

        /// <summary>
        /// Mirrors CanAcceptChange.
        /// </summary>
        private bool CanExecuteAcceptChangeCommand()
        {
            return CanAcceptChange;
        }

        public DelegateCommand GotoNextChangeCommand =>
            _GotoNextChangeCommand ?? (_GotoNextChangeCommand = new DelegateCommand(ExecuteGotoNextChangeCommand, CanExecuteGotoNextChangeCommand));

        void ExecuteGotoNextChangeCommand()
        {
            GotoNextChange();
        }

        /// <summary>
        /// Next and previous are disabled while an accept is busy; first and last are always
        /// enabled.
        /// </summary>
        bool CanExecuteGotoNextChangeCommand()
        {
            return !IsBusy;
        }


        public DelegateCommand GotoLastChangeCommand =>
            _gotoLastChangeCommand ?? (_gotoLastChangeCommand = new DelegateCommand(ExecuteExecuteGotoLastCommand, CanExecuteExecuteGotoLastCommand));

        void ExecuteExecuteGotoLastCommand()
        {
            GotoLastChange();
        }

        bool CanExecuteExecuteGotoLastCommand()
        {
            return true;
        }


        public DelegateCommand GotoPreviousChangeCommand =>
            _GotoPreviousChangeCommand ?? (_GotoPreviousChangeCommand = new DelegateCommand(ExecuteGotoPreviousChangeCommand, CanExecuteGotoPreviousChangeCommand));

        void ExecuteGotoPreviousChangeCommand()
        {
            GotoPreviousChange();
        }

        bool CanExecuteGotoPreviousChangeCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand GotoFirstChangeCommand =>
            _gotoFirstChangeCommand ?? (_gotoFirstChangeCommand = new DelegateCommand(ExecuteGotoFirstChangeCommand, CanExecuteGotoFirstChangeCommand));

        void ExecuteGotoFirstChangeCommand()
        {
            GotoFirstChange();
        }

        bool CanExecuteGotoFirstChangeCommand()
        {
            return true;
        }

        /// <summary>
        /// Jumps to the zero-based position held in ContingencyIndex.
        /// </summary>
        public DelegateCommand GotoContingencyIndexCommand =>
            _gotoContingencyIndexCommand ?? (_gotoContingencyIndexCommand = new DelegateCommand(ExecuteGotoContingencyIndexCommand));

        void ExecuteGotoContingencyIndexCommand()
        {
            GotoChange(ContingencyIndex);
        }



        /// <summary>
        /// Takes the zero-based position as the command parameter; a null parameter does nothing.
        /// </summary>
        public DelegateCommand<int?> GotoContingencyIndexCommand2 =>
            _gotoContingencyIndexCommand2 ?? (_gotoContingencyIndexCommand2 = new DelegateCommand<int?>(ExecuteGotoContingencyIndexCommand2));

        void ExecuteGotoContingencyIndexCommand2(int? parameter)
        {
            if(parameter.HasValue)
            {
                GotoChange(parameter.Value);
            }
        }


        public DelegateCommand NavigateToSummaryCommand =>
            _navigateToSummaryCommand ?? (_navigateToSummaryCommand = new DelegateCommand(ExecuteNavigateToSummaryCommand, CanExecuteNavigateToSummaryCommand));


        /// <summary>
        /// Requests navigation of the "BRASATECChangeImporter" region to the summary page.
        /// </summary>
        void ExecuteNavigateToSummaryCommand() { _regionManager.Regions["BRASATECChangeImporter"].RequestNavigate("ChangeImporterSummaryPage"); }

        bool CanExecuteNavigateToSummaryCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand ShowChangeDescriptionWindowCommand =>
            _showChangeDescriptionWindowCommand ?? (_showChangeDescriptionWindowCommand = new DelegateCommand(ExecuteShowChangeDescriptionWindowCommand));

        /// <summary>
        /// Only TrackedSnapshot changes have a detailed description window; any other change
        /// returns without showing anything.
        /// </summary>
        void ExecuteShowChangeDescriptionWindowCommand()
        {
            if(!(CurrentChange.TrackedChange is TrackedSnapshot trackedSnapshot))
            {
                return;
            }

            // The form is owned by Project's active window.
            WinFrmChangeDescription.ShowForm(trackedSnapshot.GetDetailedChangeMessage(), _mspHelper.Application.ActiveWindow.Win32Window());
        }

        /// <summary>
        /// Field value changes need an accepted parent task. Non-deleted dependencies also need
        /// their other end, when it is an added task in the list, to be accepted; for example, a
        /// new link to an unaccepted added task gives false. Deleted dependencies and all other
        /// kinds give true.
        /// </summary>
        private bool CanTaskChildChangeBeMade(IChildTrackedChange<IEditablePrjTask> childChange)
        {
            if(childChange is ChangedFieldValue<IEditablePrjTask>)
            {
                return HasAddedTaskParentBeenAccepted(childChange);
            }
            else if (childChange is ITrackedPrjDependency changedDep && changedDep.ChangeType != TrackedChangeType.Deleted)
            {
                var addedTasks = _changesHieracrchy.Where(x => x.TrackedChange is AddedPrjTask)
                    .Select(x => x.TrackedChange as AddedPrjTask);

                if (addedTasks.Select(at => at.TrackingUniqueID).Contains(changedDep.TrackingUniqueID) &&
                    !addedTasks.FirstOrDefault(at => at.TrackingUniqueID == changedDep.TrackingUniqueID).Accepted)
                {
                    return false;
                }
                else
                {
                    return HasAddedTaskParentBeenAccepted(childChange);
                }
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// False only when the parent is an added task that is still unaccepted.
        /// </summary>
        private bool HasAddedTaskParentBeenAccepted(IChildTrackedChange<IEditablePrjTask> childChange)
        {
            if (childChange.Parent.ChangeType == TrackedChangeType.Added && 
                childChange.Parent as AddedPrjTask is AddedPrjTask addedTask && addedTask.Accepted == false)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// On the last item Skip returns nothing, FirstOrDefault gives null and GotoChange ignores
        /// it, so navigation stops at the end.
        /// </summary>
        private void GotoNextChange()
        {
            int index = _changesHieracrchy.IndexOf(CurrentChange);
            TrackedChangeHierarchicalItem nextChange = _changesHieracrchy.Skip(index + 1).FirstOrDefault();

            GotoChange(nextChange);
        }

        /// <summary>
        /// On the first item Take(0) is empty, so LastOrDefault gives null and nothing happens.
        /// </summary>
        private void GotoPreviousChange()
        {
            var index = _changesHieracrchy.IndexOf(CurrentChange);
            TrackedChangeHierarchicalItem nextChange = _changesHieracrchy.Take(index).LastOrDefault();

            GotoChange(nextChange);
        }

        /// <summary>
        /// Out-of-range positions make the indexer throw. The exception is caught and the current
        /// change stays as it is; for example, index 10 in a list of 10 does nothing.
        /// </summary>
        private void GotoChange(int index)
        {
            TrackedChangeHierarchicalItem nextChange;

            try
            {
                nextChange = _changesHieracrchy[index];
            }
            catch (Exception)
            {
                nextChange = null;
            }

            if (nextChange != null)
            {
                GotoChange(nextChange);
            }
        }
        /// <summary>
        /// Null targets are ignored. Otherwise assigning CurrentChange triggers the page refresh in
        /// the PropertyChanged handler.
        /// </summary>
        private void GotoChange(TrackedChangeHierarchicalItem nextChange)
        {
            if (nextChange == null)
            {
                return;
            }

            CurrentChange = nextChange;
        }

        /// <summary>
        /// Last and First require a non-empty change list.
        /// </summary>
        private void GotoLastChange()
        {
            var lastChange = _changesHieracrchy.Last();
            GotoChange(lastChange);
        }

        private void GotoFirstChange()
        {
            var firstChange = _changesHieracrchy.First();
            GotoChange(firstChange);
        }

        /// <summary>
        /// Returning true makes Prism reuse this instance when the page is navigated to again.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
        }
        /// <summary>
        /// Reads the change hierarchy from the navigation parameters, keeps only items that carry a
        /// tracked change, counts them and sorts them by ChangeNumber. CurrentChange is set last
        /// because its handler uses the filtered, sorted list and MaxIndex.
        /// </summary>
        public void OnNavigatedTo(NavigationContext navigationContext)
        {

            _changesHieracrchy = navigationContext.Parameters.GetValue<IEnumerable<TrackedChangeHierarchicalItem>>("ChangeHierarchy").ToList();
            _changesHieracrchy = _changesHieracrchy.Where(x => x.HasTrackedChange).ToList();
            MaxIndex = _changesHieracrchy.Count();
            _changesHieracrchy = _changesHieracrchy.OrderBy(x => x.TrackedChange.ChangeNumber).ToList();
            CurrentChange = navigationContext.Parameters.GetValue<TrackedChangeHierarchicalItem>("CurrentChange");
        }

        /// <summary>
        /// Finalizer half of the dispose pattern: it passes false, while Dispose passes true and
        /// suppresses finalization.
        /// </summary>
        ~ChangeImporterSingleChangePageViewModel()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
