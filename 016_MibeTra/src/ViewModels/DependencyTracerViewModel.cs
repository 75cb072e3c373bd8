/*
 * Backs a task pane that traces the links of the task selected in Microsoft Project. A selection
 * change reloads the first selected task and splits its dependencies into predecessor and
 * successor collections ordered by driving slack. It also recomputes the flags that enable the
 * filter, view, remove and export commands. Task edits, checkbox states and removed rows live only
 * in these collections until AcceptChanges writes them back inside one undo transaction;
 * CancelChanges rebuilds them from the project. Initialize must run once a project is open so
 * events get hooked, and Dispose unhooks them before releasing the dependency objects.
 */
using Exception = System.Exception;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Events;
using TalteRo;
using TalteRo.DependencyAnalysis;
using MibeTra.Events;
using MibeTra.Models;
using MibeTra.Views;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.TextServices;
using CyraVik.WPF.Extended;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Markup;
using MsoProj = Microsoft.Office.Interop.MSProject;
using System.Reflection;
using System.Runtime.InteropServices;

using OfficeOpenXml;
using OfficeOpenXml.Table;
using Microsoft.Office.Interop.MSProject;
using Microsoft.Practices.ObjectBuilder2;
using System.Windows.Controls;
using System.ComponentModel;

namespace MibeTra.ViewModels
{
    public partial class DependencyTracerViewModel : MSPDataGridViewModelBase, ITaskPaneViewModel, IDisposable
    {
        /// <summary>
        /// Columns that come from the dependency link itself rather than from a field of the linked
        /// task; BuildDependencyTracerDataTable tells them apart from PjField entries by the enum
        /// type of each dictionary value.
        /// </summary>
        private enum _dependencyField
        {
            type,
            lag,
            drivingSlack,
        }
        /// <summary>
        /// Selects which section BuildDependencyTracerDataTable produces: the single-row parent
        /// task table or one of the two dependency tables.
        /// </summary>
        private enum _dependencyTracerTable
        {
            selectedTask,
            predecessors,
            successors
        }

        /// <summary>
        /// Raised by OnCloseRequested with empty arguments, so whatever hosts the pane can react by
        /// closing it.
        /// </summary>
        public event EventHandler CloseRequested;

        #region public bindable properties

        /// <summary>
        /// Holds the SSIButton that ExecuteFocusCommand took from the last routed event's original
        /// source; it is backed by focusCommand, a different field from _focusCommand, which caches
        /// the SetFocusCommandParameter command.
        /// </summary>
        public SSIButton FocusCommandParameter 
        {
            get { return focusCommand; }
            set 
            { 
                SetProperty(ref focusCommand, value);
            }
        }
        public IDependencyTracerSettings DTSettings
        {
            get { return _dtSettings; }
            set { SetProperty(ref _dtSettings, value); }
        }
        /// <summary>
        /// Holds at most one entry, the first task of the current selection; many methods read
        /// index 0 or FirstOrDefault of it as the parent task.
        /// </summary>
        public ObservableCollection<SelectedDependencyTracerTask> ActivelySelectedTask
        {
            get { return _activelySelectedTask; }
            set { SetProperty(ref _activelySelectedTask, value); }
        }
        public SelectedDependencyTracerTask SelectedTask
        {
            get { return _selectedTask; }
            set { SetProperty(ref _selectedTask, value); }
        }
        /// <summary>
        /// Links whose To side is the parent task, ordered by ascending driving slack; rows taken
        /// out of this collection are only unlinked in the project when AcceptChanges runs.
        /// </summary>
        public ObservableCollection<MSPTaskDependency> ActivelySelectedTaskPredecessors
        {
            get { return _activelySelectedTaskPredecessors; }
            set { SetProperty(ref _activelySelectedTaskPredecessors, value); }
        }
        public ObservableCollection<MSPTaskDependency> ActivelySelectedTaskSuccessors
        {
            get { return _activelySelectedTaskSuccessors; }
            set { SetProperty(ref _activelySelectedTaskSuccessors, value); }
        }
        public MSPTaskDependency SelectedPredecessor
        {
            get { return _selectedPredecessor; }
            set { SetProperty(ref _selectedPredecessor, value); }
        }
        public MSPTaskDependency SelectedSuccessor
        {
            get { return _selectedSuccessor; }
            set { SetProperty(ref _selectedSuccessor, value); }
        }
        /// <summary>
        /// These three flags are observed by the commands registered in the constructor, so setting
        /// one re-queries CanExecute for the filter, view, remove and export commands bound to it.
        /// </summary>
        public bool CanFilterForPredecessors
        {
            get { return _canFilterForPredecessors; }
            set { SetProperty(ref _canFilterForPredecessors, value); }
        }
        public bool CanFilterForSuccessors
        {
            get { return _canFilterForSuccessors; }
            set { SetProperty(ref _canFilterForSuccessors, value); }
        }
        public bool CanFilterForAllDependencies
        {
            get { return _canFilterForAllDependencies; }
            set { SetProperty(ref _canFilterForAllDependencies, value); }
        }
        public string DateFormat
        {
            get { return _dateFormat; }
            set { SetProperty(ref _dateFormat, value); }
        }
        /// <summary>
        /// Set while dependencies are read with progress reporting (more than 25 links) and during
        /// Excel export; LoadObservableCollections also passes it to the dependency factory.
        /// </summary>
        public bool IsLoadingDependencies
        {
            get { return _isLoadingDependencies; }
            set { SetProperty(ref _isLoadingDependencies, value); }
        }
        public bool CanIncreaseDuration 
        {
            get { return _canIncreaseDuration; }
            set { SetProperty(ref _canIncreaseDuration, value); }
        }
        public bool CanDecreaseDuration 
        {
            get { return _canDecreaseDuration; }
            set { SetProperty(ref _canDecreaseDuration, value); }
        }
        /// <summary>
        /// Column descriptors for the dependency grids, rebuilt from the settings' five additional
        /// fields. Their names begin with the Dependency prefix that the reflection filter in
        /// CreateExportValuesDictionary looks for, so renaming them changes which columns the raw
        /// export gets.
        /// </summary>
        public DisplayableMSPField DependencyTablesAdditionalField1 
        {
            get { return _dependencyTablesAdditionalField1; }
            set { SetProperty(ref _dependencyTablesAdditionalField1, value); }
        }
        public DisplayableMSPField DependencyTablesAdditionalField2
        {
            get { return _dependencyTablesAdditionalField2; }
            set { SetProperty(ref _dependencyTablesAdditionalField2, value); }
        }
        public DisplayableMSPField DependencyTablesAdditionalField3
        {
            get { return _dependencyTablesAdditionalField3; }
            set { SetProperty(ref _dependencyTablesAdditionalField3, value); }
        }
        public DisplayableMSPField DependencyTablesAdditionalField4
        {
            get { return _dependencyTablesAdditionalField4; }
            set { SetProperty(ref _dependencyTablesAdditionalField4, value); }
        }
        public DisplayableMSPField DependencyTablesAdditionalField5
        {
            get { return _dependencyTablesAdditionalField5; }
            set { SetProperty(ref _dependencyTablesAdditionalField5, value); }
        }
        /// <summary>
        /// Column descriptors for the parent task grid; SetSelectedTaskAdditionalFields assigns
        /// them by reflection using the name SelectedTaskTableAdditionalField plus a 1-based index,
        /// so the names must keep that form.
        /// </summary>
        public DisplayableMSPField SelectedTaskTableAdditionalField1
        {
            get { return _selectedTaskTableAdditionalField1; }
            set { SetProperty(ref _selectedTaskTableAdditionalField1, value); }
        }
        public DisplayableMSPField SelectedTaskTableAdditionalField2
        {
            get { return _selectedTaskTableAdditionalField2; }
            set { SetProperty(ref _selectedTaskTableAdditionalField2, value); }
        }
        public DisplayableMSPField SelectedTaskTableAdditionalField3
        {
            get { return _selectedTaskTableAdditionalField3; }
            set { SetProperty(ref _selectedTaskTableAdditionalField3, value); }
        }
        public DisplayableMSPField SelectedTaskTableAdditionalField4
        {
            get { return _selectedTaskTableAdditionalField4; }
            set { SetProperty(ref _selectedTaskTableAdditionalField4, value); }
        }
        public DisplayableMSPField SelectedTaskTableAdditionalField5
        {
            get { return _selectedTaskTableAdditionalField5; }
            set { SetProperty(ref _selectedTaskTableAdditionalField5, value); }
        }
        /// <summary>
        /// Counts shown for the two grids; they are set after loading and reset to zero when
        /// clearing, while RemovedCheckedItems leaves them unchanged.
        /// </summary>
        public int PredecessorsCount
        {
            get { return _predecessorsCount; }
            set { SetProperty(ref _predecessorsCount, value); }
        }
        public int SuccessorsCount
        {
            get { return _successorsCount; }
            set { SetProperty(ref _successorsCount, value); }
        }
        #endregion public bindable properties
        /// <summary>
        /// The three collections are created before anything else because
        /// ClearObservableCollections calls Clear on them and cannot work on null. The date format
        /// is read here once and again on Initialize and on project change.
        /// </summary>
        public DependencyTracerViewModel(
            IAldeTix brasatecApp,
            IDependencyTracerSettings dtSettings,
            IEventAggregator eventAggregator,
            IMSPHelper mspHelper,
            ISSIExcelHelper xlHelper,
            IProgressKeeper pk
            ) : base(mspHelper, xlHelper)
        {
            _activelySelectedTask = new ObservableCollection<SelectedDependencyTracerTask>();
            _activelySelectedTaskPredecessors = new ObservableCollection<MSPTaskDependency>();
            _activelySelectedTaskSuccessors = new ObservableCollection<MSPTaskDependency>();

            _brasatecApp = brasatecApp;
            DTSettings = dtSettings;

            _eventAggregator = eventAggregator;
            _pk = pk;
            _eventsHookedUp = false;

            DateFormat = _mspHelper.Application.GetDateFormatString();

            // Command set off of boolean check
            ShowPredecessorsCommand.ObservesProperty(() => CanFilterForPredecessors);
            ShowSuccessorsCommand.ObservesProperty(() => CanFilterForSuccessors);
            ShowAllDependenciesCommand.ObservesProperty(() => CanFilterForAllDependencies);

            // ObservesProperty makes each command raise CanExecuteChanged whenever the named
            // property raises PropertyChanged, so the Can flags alone switch these buttons on and
            // off.
            AddPredecessorsToViewCommand.ObservesProperty(() => CanFilterForPredecessors);
            AddSuccessorsToCurrentViewCommand.ObservesProperty(() => CanFilterForSuccessors);
            AddAllDependenciesToCurrentViewCommand.ObservesProperty(() => CanFilterForAllDependencies);

            ExportPredecessorsToExcelCommand.ObservesProperty(() => CanFilterForPredecessors);
            RemoveCheckedPredecessorsCommand.ObservesProperty(() => CanFilterForPredecessors);
            ExportSuccessorsToExcelCommand.ObservesProperty(() => CanFilterForSuccessors);
            RemoveCheckedSuccessorsCommand.ObservesProperty(() => CanFilterForSuccessors);
            ExportAllToExcelCommand.ObservesProperty(() => CanFilterForAllDependencies);

            // Double-click navigation is disabled while IsBusy is true, such as during
            // AcceptChanges and the Excel export.
            DoubleClickGoToCommand.ObservesProperty(() => IsBusy);
        }

        /// <summary>
        /// Does nothing, and hooks no events, when Project has no active project. The settings are
        /// bound to the project first, so the field headers and the additional field values read
        /// afterwards come from that project.
        /// </summary>
        public void Initialize()
        {
            if (_mspHelper.Application.ActiveProject == null) { return; }

            DateFormat = _mspHelper.Application.GetDateFormatString();
            DTSettings.SetProject(_mspHelper.Application.ActiveProject);
            SetDependencyTableAdditionalFields();
            SetSelectedTaskAdditionalFields();

            LoadObservableCollections();
            HookupEvents();
        }

        /// <summary>
        /// A project switch only rebuilds the column headers from the settings; the dependency rows
        /// are not reloaded in this handler.
        /// </summary>
        private void DTSettings_AfterProjectChanged(object sender, EventArgs e)
        {
            SetDependencyTableAdditionalFields();
            SetSelectedTaskAdditionalFields();
        }
        /// <summary>
        /// After a save the rows are reloaded too, because each row's additional field values were
        /// read with the previous field choices.
        /// </summary>
        private void DTSettings_AfterSettingsSaved(object sender, EventArgs e)
        {
            SetDependencyTableAdditionalFields();
            SetSelectedTaskAdditionalFields();
            LoadObservableCollections();
        }

        private void OnCloseRequested()
        {
            CloseRequested?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Reads the date format again, since the new project may use a different one, then reloads
        /// the grids from that project's selection.
        /// </summary>
        private void ActiveProject_Change(MsoProj.Project pj)
        {
            DateFormat = _mspHelper.Application.GetDateFormatString();
            LoadObservableCollections();
        }
        /// <summary>
        /// Only task selections are handled. The grids are rebuilt only when the first selected
        /// task's UID differs from the one shown, so reselecting the same task keeps checkboxes and
        /// unsaved edits. Any failure, such as a selection with no tasks, empties the grids.
        /// </summary>
        private void _prjApp_WindowSelectionChange(MsoProj.Window Window, MsoProj.Selection sel, object selType)
        {
            if ((MsoProj.PjItemType)selType != MsoProj.PjItemType.pjTask) { return; }

            try
            {
                MsoProj.Task t = _mspHelper.Application.ActiveSelection.Tasks[1];
                int uid = GetUID(t);
                SelectedDependencyTracerTask selectedTaskUID = ActivelySelectedTask.FirstOrDefault();

                if (selectedTaskUID == null || uid != int.Parse(selectedTaskUID.UniqueID))
                {
                    LoadObservableCollections();
                }
            }
            catch (Exception)
            {
                ClearObservableCollections();
            }
        }

        /// <summary>
        /// Rebuilds everything from the current selection. It probes for a selected task and builds
        /// the parent entry. It then converts the task's TaskDependencies into MSPTaskDependency
        /// objects and drops unresolved external links. UpdateObservableCollections receives the
        /// result, and the counts are refreshed afterwards.
        /// </summary>
        private void LoadObservableCollections()
        {
            bool taskSelected;

            Selection sel = null;
            try
            {
                Task t;
                sel = _mspHelper.Application.ActiveSelection;
                t = sel?.Tasks[1];
                // Reading UniqueID throws when there is no selection or no task, because t is then
                // null; that exception is how this probe detects an empty selection, and the value
                // itself is unused.
                int uid = t.UniqueID;
                taskSelected = true;
            }
            catch (Exception)
            {
                taskSelected = false;
            }

            // No Selected Tasks
            if (!taskSelected)
            {
                ClearObservableCollections();
                return;
            }

            List<SelectedDependencyTracerTask> activelySelectedTask = GetDeafultSelectedTask(sel.Tasks);
            if (activelySelectedTask.Count == 0)
            {
                ClearObservableCollections();
                return;
            }

            Task selectedTask = activelySelectedTask[0].Task;
            int dependencyCount = selectedTask.TaskDependencies.Count;
            // Progress reporting is turned on only above 25 links. For example, a task with 30
            // links sets the keeper's maximum to 30 and starts at 0, while a task with 10 links
            // loads without it.
            if (dependencyCount > 25)
            {
                _pk.Max = dependencyCount;
                _pk.Value = 0;
                _pk.Message = "Loading Dependency Info...";
                IsLoadingDependencies = true;
            }
            IEnumerable<MSPTaskDependency> eligibleDependencies = MSPTaskDependency.FromMSPTaskDependencies(selectedTask.TaskDependencies, _mspHelper.MultiProject, IsLoadingDependencies, _pk);
            eligibleDependencies = RemoveBadExternalDependencies(eligibleDependencies);
            
            // Cleared here so the flag never stays set once loading has finished.
            IsLoadingDependencies = false;

            UpdateObservableCollections(activelySelectedTask, eligibleDependencies);

            PredecessorsCount = ActivelySelectedTaskPredecessors.Count;
            SuccessorsCount = ActivelySelectedTaskSuccessors.Count;
        }

        /// <summary>
        /// A link whose ToUID equals the parent UID is a predecessor, and its From task is the far
        /// side. A link whose FromUID matches is a successor, with its To task as the far side.
        /// Links matching neither are dropped. Each kept link reads its far-side task's additional
        /// field values and is struck through when that task is inactive.
        /// </summary>
        private void UpdateObservableCollections(IEnumerable<SelectedDependencyTracerTask> activelySelectedTask, IEnumerable<MSPTaskDependency> deps)
        {
            SelectedDependencyTracerTask newSelectedTask = activelySelectedTask.FirstOrDefault();
            SelectedTask = newSelectedTask;
            // An empty input replaces all three collections with new empty ones and turns off the
            // all-dependencies flag; the per-table flags keep their previous values.
            if (newSelectedTask == null)
            {
                ActivelySelectedTask = new ObservableCollection<SelectedDependencyTracerTask>();
                ActivelySelectedTaskPredecessors = new ObservableCollection<MSPTaskDependency>();
                ActivelySelectedTaskSuccessors = new ObservableCollection<MSPTaskDependency>();
                CanFilterForAllDependencies = false;
                return;
            }

            ActivelySelectedTask = new ObservableCollection<SelectedDependencyTracerTask>(activelySelectedTask);

            // Find Preds and Succs
            string uid = newSelectedTask.UniqueID;
            // Matching is done on UniqueID strings; for example, with parent UID "12", a link 7 to
            // 12 goes to the predecessors and a link 12 to 30 to the successors.
            List<MSPTaskDependency> prds = new List<MSPTaskDependency>();
            List<MSPTaskDependency> scs = new List<MSPTaskDependency>();
            foreach(MSPTaskDependency d in deps)
            {
                Task t = null;
                if (d.ToUID == uid)
                {
                    prds.Add(d);
                    t = d.From;
                }
                else if (d.FromUID == uid)
                {
                    scs.Add(d);
                    t = d.To;
                }

                if (t != null)
                {
                    d.Strike = !t.IsActive();
                    d.AdditionalField1Value = GetAdditionalFieldValue(DTSettings.AdditionalField1, t);
                    d.AdditionalField2Value = GetAdditionalFieldValue(DTSettings.AdditionalField2, t);
                    d.AdditionalField3Value = GetAdditionalFieldValue(DTSettings.AdditionalField3, t);
                    d.AdditionalField4Value = GetAdditionalFieldValue(DTSettings.AdditionalField4, t);
                    d.AdditionalField5Value = GetAdditionalFieldValue(DTSettings.AdditionalField5, t);
                    d.AllowUIChanges = true;
                }
            }

            // Sorting ascending by DrivingSlackMinutes puts the links with the least driving slack
            // at the top of each grid.
            ActivelySelectedTaskPredecessors = new ObservableCollection<MSPTaskDependency>(prds.OrderBy(dep => dep.DrivingSlackMinutes));
            ActivelySelectedTaskSuccessors = new ObservableCollection<MSPTaskDependency>(scs.OrderBy(dep => dep.DrivingSlackMinutes));

            SetConditionalFilterVariables();
        }

        /// <summary>
        /// The enum's default value marks an unused slot in the settings and yields null instead of
        /// a field read from the task.
        /// </summary>
        private string GetAdditionalFieldValue(PjField additionalFieldConst, Task t)
        {
            return additionalFieldConst != default(PjField) ? t.GetField(additionalFieldConst) : null;
        }

        /// <summary>
        /// Each per-table flag follows whether its collection has any item, and the combined flag
        /// is true when either is. For example, two predecessors and no successors enable only the
        /// predecessor and all-dependency commands.
        /// </summary>
        private void SetConditionalFilterVariables()
        {
            CanFilterForPredecessors = ActivelySelectedTaskPredecessors.Any();
            CanFilterForSuccessors = ActivelySelectedTaskSuccessors.Any();
            CanFilterForAllDependencies = CanFilterForPredecessors || CanFilterForSuccessors;
        }

        /// <summary>
        /// Clears the existing collections in place rather than replacing them, so views bound to
        /// these instances see the items removed, and the flags then all become false.
        /// </summary>
        private void ClearObservableCollections()
        {
            ActivelySelectedTask.Clear();
            ActivelySelectedTaskPredecessors.Clear();
            PredecessorsCount = 0;
            ActivelySelectedTaskSuccessors.Clear();
            SuccessorsCount = 0;

            SetConditionalFilterVariables();
        }

        // remove external deps that have UIDs of 0 (meaning that the external sources are not in active subprojects at the moment, and cannot be tracked down)
        // Issue to explore is if a dependency is placed in as an internal dependency that happens to have 0's as the uids, there might be an issue.
        private List<MSPTaskDependency> RemoveBadExternalDependencies(IEnumerable<MSPTaskDependency> deps)
        {
            // A null input gives an empty list rather than null, so the enumeration in
            // UpdateObservableCollections still works.
            if (deps == null)
            {
                return new List<MSPTaskDependency>();
            }

            List<MSPTaskDependency> retVal = deps.ToList();
            // only want to remove deps if they are in a master project that contains at least one subproject
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                retVal = deps.Where(d => d.FromUID != "0" && d.ToUID != "0").ToList();
            }
            return retVal;
        }

        /// <summary>
        /// In a master project that has subprojects the UID comes from the multi-project helper;
        /// otherwise the task's own UniqueID is used.
        /// </summary>
        private int GetUID(Task t)
        {
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                return _mspHelper.MultiProject.GetTaskUID(t);
            }
            return t.UniqueID;
        }

        /// <summary>
        /// Only the first task of the selection is used. Any exception while reading it is
        /// swallowed and gives an empty list, which LoadObservableCollections treats like no
        /// selection.
        /// </summary>
        private List<SelectedDependencyTracerTask> GetDeafultSelectedTask(MsoProj.Tasks tsks)
        {
            List<SelectedDependencyTracerTask> retVal = new List<SelectedDependencyTracerTask>();
            if (tsks == null)
            {
                return retVal;
            }
            Task t = null;
            try
            {
                t = tsks[1];
                if (t != null)
                {
                    int uid = GetUID(t);
                    SelectedDependencyTracerTask newST = new SelectedDependencyTracerTask(t)
                    {
                        AdditionalField1Value = GetAdditionalFieldValue(DTSettings.AdditionalField1, t),
                        AdditionalField2Value = GetAdditionalFieldValue(DTSettings.AdditionalField2, t),
                        AdditionalField3Value = GetAdditionalFieldValue(DTSettings.AdditionalField3, t),
                        AdditionalField4Value = GetAdditionalFieldValue(DTSettings.AdditionalField4, t),
                        AdditionalField5Value = GetAdditionalFieldValue(DTSettings.AdditionalField5, t)
                    };
                    retVal.Add(newST);
                }
            }
            catch (Exception) { }

            return retVal;
        }

#region Commands
        /// <summary>
        /// Double-clicking a grid row jumps to the task on the far side of that link.
        /// </summary>
        public DelegateCommand<MouseEventArgs> DoubleClickGoToCommand =>
            _doubleClickGoToCommand ?? (_doubleClickGoToCommand = new DelegateCommand<MouseEventArgs>(ExecuteDoubleClickGoToCommand, CanExecuteDoubleClickGoToCommand));
        void ExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            MsoProj.Task t = null;
            FrameworkElement origSender = parameter.Source as FrameworkElement;

            // Determine if this is comming from the predecessors or successors DataGrid
            bool isPredecessor = origSender.Name.ToLower().Contains("predecessor");
            // A predecessor row navigates to its From task and a successor row to its To task. The
            // grid is told apart by the source element's name, compared in lower case, so the
            // predecessor grid's name must keep containing "predecessor".
            if (isPredecessor)
            {
                if (SelectedPredecessor != null)
                {
                    t = SelectedPredecessor.From;
                }
            }
            else
            {
                if (SelectedSuccessor != null)
                {
                    t = SelectedSuccessor.To;
                }
            }

            // Navigation happens only when the base class's CanGotoTask accepts the event
            // arguments and a row is selected in the chosen grid.
            if (CanGotoTask(parameter) && t != null)
            {
                GoToTask(t);
            }
        }
        bool CanExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            return !IsBusy;
        }

        public DelegateCommand ShowPredecessorsCommand =>
            _showPredecessorsCommand ?? (_showPredecessorsCommand = new DelegateCommand(ExecuteShowPredecessorsCommand, CanExecuteShowPredecessorsCommand));
        private void ExecuteShowPredecessorsCommand()
        {
            ShowDependencies(DependencyFilterType.predecessors, false);
        }
        /// <summary>
        /// This check also writes CanFilterForPredecessors from the current collection, so the flag
        /// is refreshed each time CanExecute is queried; the successor checks only read their flag.
        /// </summary>
        private bool CanExecuteShowPredecessorsCommand()
        {
            CanFilterForPredecessors = ActivelySelectedTaskPredecessors.Any();
            return CanFilterForPredecessors;
        }

        public DelegateCommand AddPredecessorsToViewCommand =>
            _addPredecessorsToViewCommand ?? (_addPredecessorsToViewCommand = new DelegateCommand(ExecuteAddPredecessorsToViewCommand, CanExecuteAddPredecessorsToViewCommand));
        private void ExecuteAddPredecessorsToViewCommand()
        {
            ShowDependencies(DependencyFilterType.predecessors, true);
        }
        private bool CanExecuteAddPredecessorsToViewCommand()
        {
            CanFilterForPredecessors = ActivelySelectedTaskPredecessors.Any();
            return CanFilterForPredecessors;
        }

        public DelegateCommand ShowSuccessorsCommand =>
            _showSuccessorsCommand ?? (_showSuccessorsCommand = new DelegateCommand(ExecuteShowSuccessorsCommand, CanExecuteShowSuccessorsCommand));
        private void ExecuteShowSuccessorsCommand()
        {
            ShowDependencies(DependencyFilterType.successors, false);
        }
        private bool CanExecuteShowSuccessorsCommand()
        {
            return CanFilterForSuccessors;
        }

        public DelegateCommand AddSuccessorsToCurrentViewCommand =>
            _addSuccessorsToCurrentViewCommand ?? (_addSuccessorsToCurrentViewCommand = new DelegateCommand(ExecuteAddSuccessorsToCurrentView, CanExecuteAddSuccessorsToCurrentView));
        private void ExecuteAddSuccessorsToCurrentView()
        {
            ShowDependencies(DependencyFilterType.successors, true);
        }
        private bool CanExecuteAddSuccessorsToCurrentView()
        {
            return CanFilterForSuccessors;
        }

        public DelegateCommand ShowAllDependenciesCommand =>
            _showAllDependenciesCommand ?? (_showAllDependenciesCommand = new DelegateCommand(ExecuteShowAllDependenciesCommand, CanExecuteShowAllDependenciesCommand));
        private void ExecuteShowAllDependenciesCommand()
        {
            ShowDependencies(DependencyFilterType.all, false);
        }
        private bool CanExecuteShowAllDependenciesCommand()
        {
            return CanShowAllDependencies();
        }

        public DelegateCommand RemoveCheckedPredecessorsCommand =>
            _removeCheckedPredecessorsCommand ?? (_removeCheckedPredecessorsCommand = new DelegateCommand(ExecuteRemoveCheckedPredecessorsCommand, CanExecuteRemoveCheckedPredecessorsCommand));
        private void ExecuteRemoveCheckedPredecessorsCommand()
        {
            RemovedCheckedItems(DependencyFilterType.predecessors);
        }
        private bool CanExecuteRemoveCheckedPredecessorsCommand()
        {
            return CanFilterForPredecessors;
        }

        public DelegateCommand RemoveCheckedSuccessorsCommand =>
            _removeCheckedSuccessorsCommand ?? (_removeCheckedSuccessorsCommand = new DelegateCommand(ExecuteRemoveCheckedSuccessorsCommand, CanExecuteRemoveCheckedSuccessorsCommand));
        private void ExecuteRemoveCheckedSuccessorsCommand()
        {
            RemovedCheckedItems(DependencyFilterType.successors);
        }
        private bool CanExecuteRemoveCheckedSuccessorsCommand()
        {
            return CanFilterForSuccessors;
        }

        /// <summary>
        /// Removes checked rows from the grids only, by replacing each collection with its
        /// unchecked rows. The project keeps these links until AcceptChanges, where
        /// UnlinkRemovedDependencies finds them missing and unlinks them. The flags and counts are
        /// not recomputed here.
        /// </summary>
        private void RemovedCheckedItems(DependencyFilterType table)
        {
            if (table == DependencyFilterType.predecessors || table == DependencyFilterType.all)
            {
                ActivelySelectedTaskPredecessors = new ObservableCollection<MSPTaskDependency>(ActivelySelectedTaskPredecessors.Where(x => !x.IsChecked));
            }

            if (table == DependencyFilterType.successors || table == DependencyFilterType.all)
            {
                ActivelySelectedTaskSuccessors = new ObservableCollection<MSPTaskDependency>(ActivelySelectedTaskSuccessors.Where(x => !x.IsChecked));
            }
        }

        public DelegateCommand AddAllDependenciesToCurrentViewCommand =>
            _addAllDependenciesToCurrentViewCommand ?? (_addAllDependenciesToCurrentViewCommand = new DelegateCommand(ExecuteAddAllDependenciesToCurrentViewCommand, CanExecuteAddAllDependenciesToCurrentViewCommand));
        private void ExecuteAddAllDependenciesToCurrentViewCommand()
        {
            ShowDependencies(DependencyFilterType.all, true);
        }
        private bool CanExecuteAddAllDependenciesToCurrentViewCommand()
        {
            return CanShowAllDependencies();
        }

        private bool CanShowAllDependencies()
        {
            return CanFilterForAllDependencies;
        }

        /// <summary>
        /// Builds the task list from the checked rows and then either filters the view down to
        /// those tasks or adds them to what the current view already shows.
        /// </summary>
        private void ShowDependencies(DependencyFilterType dependencyFilterType, bool addToCurrentView)
        {
            List<Task> taskList = GetDependencyTaskList(dependencyFilterType);
            FinalizeFilter(taskList, addToCurrentView);
        }

        /// <summary>
        /// Only checked rows count, with predecessors giving their From task and successors their
        /// To task. The parent task is appended last, so it always stays in the filtered view. For
        /// example, with two checked predecessors and no checked successors, the list for all holds
        /// three tasks.
        /// </summary>
        private List<Task> GetDependencyTaskList(DependencyFilterType dependencyFilterType)
        {
            List<Task> retVal = new List<Task>();
            switch (dependencyFilterType)
            {
                case DependencyFilterType.predecessors:
                    retVal = ActivelySelectedTaskPredecessors.Where(tDep => tDep.IsChecked).Select(tDep => tDep.From).ToList();
                    break;

                case DependencyFilterType.successors:
                    retVal = ActivelySelectedTaskSuccessors.Where(tDep => tDep.IsChecked).Select(tDep => tDep.To).ToList();
                    break;

                case DependencyFilterType.all:
                    retVal = ActivelySelectedTaskPredecessors.Where(tDep => tDep.IsChecked).Select(tDep => tDep.From).ToList();
                    retVal.AddRange(ActivelySelectedTaskSuccessors.Where(tDep => tDep.IsChecked).Select(tDep => tDep.To).ToList());
                    break;
            }
            retVal.Add(ActivelySelectedTask.FirstOrDefault().Task);

            return retVal;
        }

        private void FinalizeFilter(List<Task> tList, bool addToCurrentView)
        {

            // An empty list leaves the view untouched and skips the search for the parent task.
            if (tList.Count == 0) { return; }

            Task selectedTask = ActivelySelectedTask.FirstOrDefault().Task;

            // The view change is bracketed by the optimizer's start and end calls, and the parent
            // task is searched for only after OptimizeEnd.
            _mspHelper.Optimizer.OptimizeStart(false);

            // Summary rows stay as the project currently shows them, unless a task in the list is
            // itself a summary; then they are shown so that task can appear.
            bool showSummaries = _mspHelper.Application.ActiveProject.SummaryTasksAreVisible();
            if (tList.Any(t => t.Summary))
            {
                showSummaries = true;
            }

            if (addToCurrentView)
            {
                MSPViewUtilities.AddTasksToCurrentView(tList, showSummaries, _mspHelper.MultiProject);
            }
            else
            {
                MSPViewUtilities.FilterForTaskList(tList, showSummaries, _mspHelper.MultiProject);
            }

            _mspHelper.Optimizer.OptimizeEnd();

            bool foundTask = false;
            // The parent task is located with Project's Find on the unique ID field name, so the
            // selection lands on it after the view has changed.
            int uid = GetUID(selectedTask);
            string field = _mspHelper.Application.FieldConstantToFieldName(MsoProj.PjField.pjTaskUniqueID);
            // Find's result decides the outcome: it is true when it landed on the task with the
            // selected task's UID, and a failed search ends the loop instead of repeating.
            while (!foundTask)
            {
                foundTask = _mspHelper.Application.Find(field, "equals", uid);
                if (!foundTask)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Opens the DependencyTracerConfig dialog centered; the command is always enabled.
        /// </summary>
        public DelegateCommand AdjustSettingsCommand =>
            _adjustSettingsCommand ?? (_adjustSettingsCommand = new DelegateCommand(ExecuteAdjustSettingsCommand, CanExecuteAdjustSettingsCommand));
        private void ExecuteAdjustSettingsCommand()
        {
            ViewHelper.ShowDialogWindowCenter("DependencyTracerConfig", null, null, true);
        }
        private bool CanExecuteAdjustSettingsCommand()
        {
            return true;
        }

        /// <summary>
        /// Each dependency grid column descriptor is built from the settings' field in the same
        /// slot, so slot N of the settings always maps to column N.
        /// </summary>
        private void SetDependencyTableAdditionalFields()
        {
            DependencyTablesAdditionalField1 = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(DTSettings.AdditionalField1));
            DependencyTablesAdditionalField2 = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(DTSettings.AdditionalField2));
            DependencyTablesAdditionalField3 = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(DTSettings.AdditionalField3));
            DependencyTablesAdditionalField4 = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(DTSettings.AdditionalField4));
            DependencyTablesAdditionalField5 = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(DTSettings.AdditionalField5));
        }

        /// <summary>
        /// The parent task table always shows type, duration, percent complete, constraint type and
        /// constraint date. Those fields are therefore removed from the additional ones to avoid
        /// duplicate columns, and the remaining fields move up to the first slots.
        /// </summary>
        private void SetSelectedTaskAdditionalFields()
        {
            List<PjField> additionalFields = new List<PjField>();
            additionalFields.Add(DTSettings.AdditionalField1);
            additionalFields.Add(DTSettings.AdditionalField2);
            additionalFields.Add(DTSettings.AdditionalField3);
            additionalFields.Add(DTSettings.AdditionalField4);
            additionalFields.Add(DTSettings.AdditionalField5);
            additionalFields.RemoveAll(f => f == PjField.pjTaskType);
            additionalFields.RemoveAll(f => f == PjField.pjTaskDuration);
            additionalFields.RemoveAll(f => f == PjField.pjTaskPercentComplete);
            additionalFields.RemoveAll(f => f == PjField.pjTaskConstraintType);
            additionalFields.RemoveAll(f => f == PjField.pjTaskConstraintDate);
            // Padding starts at Count - 1, so the list can end with more than five entries. For
            // example, three remaining fields become six, and the sixth index finds no
            // SelectedTaskTableAdditionalField6 property, so the null check skips it. Each padded
            // slot gets the descriptor for the enum's default value.
            if (additionalFields.Count < 5)
            {
                for (int i = additionalFields.Count - 1; i < 5; i++)
                {
                    additionalFields.Add(default(PjField));
                }
            }

            // Properties are found by name through reflection and set with SetValue, which runs
            // the property setter and so raises change notification for the bound columns.
            for (int i = 0; i < additionalFields.Count; i++)
            {
                PropertyInfo destination = this.GetType().GetProperty($"SelectedTaskTableAdditionalField{i + 1}");
                DisplayableMSPField newValue = DisplayableMSPField.FromMSPField(_mspHelper.Fields.GetMSPField(additionalFields[i]));
                if (destination == null)
                {
                    continue;
                }
                destination.SetValue(this, newValue);
            }
        }

        public DelegateCommand DeletePredecessorCommand =>
            _deletePredecessorCommand ?? (_deletePredecessorCommand = new DelegateCommand(ExecuteDeletePredecessorCommand, CanExecuteDeletePredecessorCommand));
        private void ExecuteDeletePredecessorCommand()
        {
            DeleteDependency(true);
        }
        /// <summary>
        /// Unlinks immediately in the project rather than through the grids. A predecessor row
        /// removes the link from its From task, and a successor row the link to its To task.
        /// Without a parent or a selected row nothing happens. Exceptions from Project are
        /// swallowed, and the grids are not reloaded here.
        /// </summary>
        private void DeleteDependency(bool predecessor)
        {
            Task t = ActivelySelectedTask?.FirstOrDefault()?.Task;
            if (t == null) { return; }
            Task d = null;

            if (predecessor)
            {
                d = SelectedPredecessor?.From;
            }
            else
            {
                d = SelectedSuccessor?.To;
            }

            if (d != null)
            {
                try
                {
                    if (predecessor)
                    {
                        t.UnlinkPredecessors(d);
                    }
                    else
                    {
                        t.UnlinkSuccessors(d);
                    }
                }
                catch (Exception) { }
            }
        }
        /// <summary>
        /// Always enabled; DeleteDependency itself returns when there is no parent or no selected
        /// row.
        /// </summary>
        private bool CanExecuteDeletePredecessorCommand()
        {
            return true;
        }

        public DelegateCommand DeleteSuccessorCommand =>
            _deleteSuccessorCommand ?? (_deleteSuccessorCommand = new DelegateCommand(ExecuteDeleteSuccessorCommand, CanExecuteDeleteSuccessorCommand));
        private void ExecuteDeleteSuccessorCommand()
        {
            DeleteDependency(false);
        }
        private bool CanExecuteDeleteSuccessorCommand()
        {
            return true;
        }

        public DelegateCommand AcceptChangesCommand =>
            _acceptChangesCommand ?? (_acceptChangesCommand = new DelegateCommand(ExecuteAcceptChangesCommand));
        /// <summary>
        /// Writes all grid edits to the project as one undoable step. Events are unhooked for the
        /// duration and hooked again at the end, so handlers that reload the grids do not run while
        /// links change. The closing calls follow the catch, so the optimizer, the undo
        /// transaction, events and IsBusy are restored whether or not an error was logged.
        /// </summary>
        private void ExecuteAcceptChangesCommand()
        {
            IsBusy = true;
            UnhookEvents();
            _mspHelper.Application.OpenUndoTransaction("Accepted Dependency Tracer Changes");
            _mspHelper.Optimizer.OptimizeStart(false);
            try
            {
                // Parent task edits are applied first, then each remaining link's changes, and
                // only then are the links missing from a grid unlinked.
                SelectedTask.AdjustTask();
                Task t = ActivelySelectedTask.FirstOrDefault()?.Task;
                // handle predecessors
                if (ActivelySelectedTaskPredecessors.Any())
                {
                    ActivelySelectedTaskPredecessors.ToList().ForEach(d => { d.ChangeDependency(_mspHelper.MultiProject, _eventAggregator); });
                    UnlinkRemovedDependencies(true);
                }
                else
                {
                    // An empty grid clears every link in that direction at once by blanking the
                    // parent's UniqueIDPredecessors text instead of comparing lists.
                    if (t != null) { t.UniqueIDPredecessors = string.Empty; }
                }

                // handle successors
                if (ActivelySelectedTaskSuccessors.Any())
                {
                    ActivelySelectedTaskSuccessors.ToList().ForEach(d => { d.ChangeDependency(_mspHelper.MultiProject, _eventAggregator); });
                    UnlinkRemovedDependencies(false);
                }
                else
                {
                    if (t != null) { t.UniqueIDSuccessors = string.Empty; }
                }
            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show("An error occured", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                _brasatecApp.Logger.Log(e.Message);
                _brasatecApp.Logger.Log(e.StackTrace);
            }

            _mspHelper.Optimizer.OptimizeEnd();
            _mspHelper.Application.CloseUndoTransaction();
            HookupEvents();
            IsBusy = false;
        }

        /// <summary>
        /// Compares the links the project holds now with the UIDs still listed in the grid and
        /// removes the difference; for example, original {12, 15, 40} and grid {12, 40} leave 15 to
        /// remove.
        /// </summary>
        private void UnlinkRemovedDependencies(bool preds)
        {
            SelectedDependencyTracerTask stask = ActivelySelectedTask.FirstOrDefault();
            Task t = stask?.Task;
            if (t == null)
            {
                return;
            }

            List<int> originalDeps = GetDependencyUIDs(t, preds, out Dictionary<int, int> externalDepMap);
            List<int> currentDeps = preds ? ParseUIDs(ActivelySelectedTaskPredecessors.Select(x => x.FromUID)) : ParseUIDs(ActivelySelectedTaskSuccessors.Select(x => x.ToUID));

            IEnumerable<int> deadLinks = originalDeps.Except(currentDeps).ToList();
            List<Task> externalsToDeleteAfter = new List<Task>();
            foreach (int value in deadLinks)
            {
                try
                {
                    // For an external link the map gives the UID of the placeholder task inside
                    // the parent's own project, and that placeholder task is deleted, which
                    // removes its link with it.
                    if (externalDepMap.TryGetValue(value, out int childIndex))
                    {
                        t.ProjectObject().Tasks.Cast<Task>().FirstOrDefault(x => x != null && x.UniqueID == childIndex)?.Delete();
                    }
                    else
                    {
                        // The task is found by matching the UID taken from GetTaskUID, since this
                        // collection's index is a position, not a UID.
                        Task dependencyToDelete = _mspHelper.Application.ActiveProject.Tasks.Cast<Task>().FirstOrDefault(x => x != null && _mspHelper.MultiProject.GetTaskUID(x) == value);
                        if (dependencyToDelete != null)
                        {
                            externalsToDeleteAfter.Add(dependencyToDelete);
                        }
                    }
                }
                catch (COMException) { }
            }

            // Internal tasks are unlinked only after the loop, so every lookup above runs before
            // any link changes.
            if (preds)
            {
                externalsToDeleteAfter.ForEach(x => { t.UnlinkPredecessors(x); });
            }
            else
            {
                externalsToDeleteAfter.ForEach(x => { t.UnlinkSuccessors(x); });
            }
        }

        /// <summary>
        /// Values that are not integers are dropped, so they never count as current links.
        /// </summary>
        private List<int> ParseUIDs(IEnumerable<string> uids)
        {
            List<int> retVal = new List<int>();
            foreach (string uid in uids)
            {
                if (int.TryParse(uid, out int parsedUID))
                {
                    retVal.Add(parsedUID);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Lists the UIDs of the tasks on the chosen side of each link. For an external
        /// placeholder, its source task's UID is listed instead, and externalDepMap maps that
        /// source UID to the placeholder's own UniqueID. A second placeholder for the same source
        /// overwrites the first entry.
        /// </summary>
        private List<int> GetDependencyUIDs(Task t, bool isPredecessor, out Dictionary<int, int> externalDepMap)
        {
            List<int> taskUIDs = new List<int>();
            externalDepMap = new Dictionary<int, int>();

            IEnumerable<TaskDependency> taskDeps = isPredecessor ? t.PredecessorDependencies(_mspHelper.MultiProject) : t.SuccessorDependencies(_mspHelper.MultiProject);

            foreach (TaskDependency dep in taskDeps)
            {
                Task tDep = isPredecessor ? dep.From : dep.To;
                if (tDep.ExternalTask)
                {
                    Task originalSourceTask = _mspHelper.MultiProject.GetExternalDependencySourceTask(dep, isPredecessor);
                    int sourceUID = _mspHelper.MultiProject.GetTaskUID(originalSourceTask);
                    externalDepMap[sourceUID] = tDep.UniqueID;
                    taskUIDs.Add(sourceUID);
                }
                else
                {
                    taskUIDs.Add(_mspHelper.MultiProject.GetTaskUID(tDep));
                }
            }

            return taskUIDs;
        }

        /// <summary>
        /// Discards grid edits, removed rows and checkbox states by rebuilding everything from the
        /// project.
        /// </summary>
        public DelegateCommand CancelChangesCommand =>
            _cancelChangesCommand ?? (_cancelChangesCommand = new DelegateCommand(ExecuteCancelChangesCommand));
        private void ExecuteCancelChangesCommand()
        {
            LoadObservableCollections();
        }

        public DelegateCommand<object> SetFocusCommandParameter =>
            _focusCommand ?? (_focusCommand = new DelegateCommand<object>(ExecuteFocusCommand, CanExecuteFocusCommand));
        /// <summary>
        /// Stores the clicked SSIButton from the routed event's original source; a null parameter
        /// is ignored.
        /// </summary>
        private void ExecuteFocusCommand(object parameter)
        {
            if (parameter == null) { return; }
            var routedEventArgs = parameter as RoutedEventArgs;
            var origSender = routedEventArgs.OriginalSource as SSIButton;
            FocusCommandParameter = origSender;
        }
        private bool CanExecuteFocusCommand(object parameter)
        {
            return true;
        }

        public DelegateCommand IncreaseDurationCommand =>
            _increaseDurationCommand ?? (_increaseDurationCommand = new DelegateCommand(ExecuteIncreaseDurationCommand, CanExecuteIncreaseDurationCommand));
        private void ExecuteIncreaseDurationCommand()
        {
            EditDurationString(true);
        }
        private bool CanExecuteIncreaseDurationCommand()
        {
            return true;
        }

        public DelegateCommand DecreaseDurationCommand =>
            _decreaseDurationCommand ?? (_decreaseDurationCommand = new DelegateCommand(ExecuteDecreaseDurationCommand, CanExecuteDecreaseDurationCommand));
        private void ExecuteDecreaseDurationCommand()
        {
            EditDurationString(false);
        }
        private bool CanExecuteDecreaseDurationCommand()
        {
            return true;
        }

        /// <summary>
        /// Steps the duration by one of the units it is written in, so "10 days" becomes "11 days"
        /// or "9 days". The text is parsed to minutes and a unit; if that fails, the task's
        /// scheduled duration and the unit of its scheduled duration text are used. A result below
        /// zero becomes zero minutes, so "0.5 days" decreased gives zero. Only
        /// SelectedTask.DurationString changes here.
        /// </summary>
        private void EditDurationString(bool increase)
        {
            if (SelectedTask == null) { return; }
            if (string.IsNullOrWhiteSpace(SelectedTask.DurationString)) { return;  }
            // determine number of appropriate minutes based on the Activities Duration
            //      i.e. 10 Days is not based on 24 hour workday, so total minutes are 10 * 480 (8 hour work day)
            int totalDurationMinutes = 0;
            PjFormatUnit unit;
            try
            {
                totalDurationMinutes = MSPDurationUtilities.ConvertDurationStringToDurationMinutes(SelectedTask.DurationString, _mspHelper.Application.ActiveProject);
                unit = MSPDurationUtilities.GetDurationUnitType(SelectedTask.DurationString);
            }
            catch (Exception)
            {
                totalDurationMinutes = SelectedTask.Task.ScheduledDuration;
                unit = MSPDurationUtilities.GetDurationUnitType(SelectedTask.Task.GetField(PjField.pjTaskScheduledDuration));
            }
            // convert minutes to same unit as original duration reference
            double origDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(totalDurationMinutes, unit, _mspHelper.Application.ActiveProject);
            if (increase)
            {
                origDuration = origDuration + 1;
            }
            else
            {
                origDuration = origDuration - 1;
            }

            if (origDuration < 0.0)
            {
                totalDurationMinutes = 0;
            }
            else
            {
                totalDurationMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(origDuration, unit, _mspHelper.Application.ActiveProject);
            }

            SelectedTask.DurationString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(totalDurationMinutes, unit, _mspHelper.Application.ActiveProject);
        }

        public DelegateCommand ExportPredecessorsToExcelCommand => 
            _exportPredecessorsToExcelCommand ?? (_exportPredecessorsToExcelCommand = new DelegateCommand(ExecuteExportPredecessorsToExcelCommand, CanExecuteExportPredecessorsToExcelCommand));
        private void ExecuteExportPredecessorsToExcelCommand()
        {
            CreateXLSheet(DependencyFilterType.predecessors);
        }
        private bool CanExecuteExportPredecessorsToExcelCommand()
        {
            return CanFilterForPredecessors;
        }

        public DelegateCommand ExportSuccessorsToExcelCommand => 
            _exportSuccessorsToExcelCommand ?? (_exportSuccessorsToExcelCommand = new DelegateCommand(ExecuteExportSuccessorsToExcelCommand, CanExecuteExportSuccessorsToExcelCommand));
        private void ExecuteExportSuccessorsToExcelCommand()
        {
            CreateXLSheet(DependencyFilterType.successors);
        }
        private bool CanExecuteExportSuccessorsToExcelCommand()
        {
            return CanFilterForSuccessors;
        }

        public DelegateCommand ExportAllToExcelCommand => 
            _exportAllToExcelCommand ?? (_exportAllToExcelCommand = new DelegateCommand(ExecuteExportAllToExcelCommand, CanExecuteExportAllToExcelCommand));
        private void ExecuteExportAllToExcelCommand()
        {
            CreateXLSheet(DependencyFilterType.all);
        }
        private bool CanExecuteExportAllToExcelCommand()
        {
            return CanFilterForAllDependencies;
        }

        /// <summary>
        /// Builds a workbook with two sheets and then saves and opens it. "Simple View" holds the
        /// parent section and the checked rows of the exported tables. "Raw View" holds one row per
        /// link of those tables, checked or not. Progress advances in five steps, matching the
        /// maximum of 5 set here.
        /// </summary>
        private void CreateXLSheet(DependencyFilterType exportType)
        {
            #region --- Create Excel Report ---
            IsBusy = true;
            _pk.Value = 0;
            _pk.SetMessage("Exporting to Excel...");
            _pk.Max = 5;
            IsLoadingDependencies = true;

            // The package is disposed at the end of the using block, after the file has been saved
            // and handed to the shell.
            using (ExcelPackage pk = new ExcelPackage())
            {

                //Create Simple Report.
                int nextFirstRow = 1;
                ExcelWorksheet siW = pk.Workbook.Worksheets.Add("Simple View");
                ExcelWorksheet rawW = pk.Workbook.Worksheets.Add("Raw View");

                CreateExcelExportSection(siW, nextFirstRow, "Parent Task Information:", BuildDependencyTracerDataTable(_dependencyTracerTable.selectedTask), out nextFirstRow);
                _pk.IncrementProgressValue(1, "");

                List<IDictionary<string, object>> rawValues = new List<IDictionary<string, object>>();

                if (exportType == DependencyFilterType.predecessors || exportType == DependencyFilterType.all)
                {
                    // Each section starts one row below the previous section's lastRow, which
                    // leaves a blank row between sections.
                    CreateExcelExportSection(siW, nextFirstRow + 1, "Predecessor Information:", BuildDependencyTracerDataTable(_dependencyTracerTable.predecessors), out nextFirstRow);
                    rawValues.AddRange(CreateExportValuesDictionaries(ActivelySelectedTaskPredecessors, ActivelySelectedTask[0], MSPDependencyDirection.Predecessor));
                }
                _pk.IncrementProgressValue(1, "");

                if (exportType == DependencyFilterType.successors || exportType == DependencyFilterType.all)
                {
                    CreateExcelExportSection(siW, nextFirstRow + 1, "Successor Information:", BuildDependencyTracerDataTable(_dependencyTracerTable.successors), out nextFirstRow);
                    rawValues.AddRange(CreateExportValuesDictionaries(ActivelySelectedTaskSuccessors, ActivelySelectedTask[0], MSPDependencyDirection.Successor));
                }

                // Columns of the simple sheet are fitted to their contents over the sheet's whole
                // used range.
                siW.Cells[siW.Dimension.Address].AutoFitColumns();
                _pk.IncrementProgressValue(1, "");

                // LoadFromDictionaries writes the dictionary keys as a header row and styles the
                // range as a table; the columns are then fitted to widths between 30 and 50.
                rawW.Cells[1,1].LoadFromDictionaries(rawValues, true, OfficeOpenXml.Table.TableStyles.Medium18);
                rawW.Cells[rawW.Dimension.Address].AutoFitColumns(30d, 50d);
                _pk.IncrementProgressValue(1, "");

                // The export folder under the install directory is created if it is missing. The
                // file name joins the current time parts without zero padding, so a single-digit
                // month or hour is written with one digit.
                DirectoryInfo di = new DirectoryInfo(Path.Combine(_brasatecApp.InstallDirectory, "Exports", "Dependency Tracer"));
                if (!di.Exists) { di.Create(); }
                string newFile = Path.Combine(di.FullName,
                    $"Dependency Export {DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}_{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}.xlsx");

                pk.SaveAs(newFile);
                _pk.IncrementProgressValue(1, "");

                // Process.Start opens the saved workbook with whatever application the shell
                // associates with .xlsx files.
                Process.Start(newFile);
            }
            IsLoadingDependencies = false;
            IsBusy = false;
            #endregion
        }

        /// <summary>
        /// A null list or parent gives an empty list; otherwise there is one dictionary per link,
        /// in collection order.
        /// </summary>
        private IEnumerable<IDictionary<string, object>> CreateExportValuesDictionaries(IEnumerable<MSPTaskDependency> deps, SelectedDependencyTracerTask parent, MSPDependencyDirection depDir)
        {
            List<IDictionary<string, object>> retVal = new List<IDictionary<string, object>>();

            if (deps == null || parent == null) { return retVal; }

            foreach (MSPTaskDependency dep in deps)
            {
                retVal.Add(CreateExportValuesDictionary(dep, parent, depDir));
            }

            return retVal;
        }

        /// <summary>
        /// Builds one raw export row: parent columns and direction, then the far-side task's ID,
        /// UID and name, followed by the link type, lag and driving slack. The ID and UID strings
        /// are converted with int.Parse.
        /// </summary>
        private IDictionary<string, object> CreateExportValuesDictionary(MSPTaskDependency dep, SelectedDependencyTracerTask parent, MSPDependencyDirection depDir)
        {
            IDictionary<string, object> retVal = new Dictionary<string, object>();

            if (dep == null || parent == null) { return retVal; }

            retVal.Add("Parent ID", parent.ID);
            retVal.Add("Parent UID", parent.UniqueID);
            retVal.Add("Parent Name", parent.Name);
            retVal.Add("Dependency Direction", depDir.DescriptionAttr());

            int id = 0;
            int uid = 0;
            string name = string.Empty;
            MsoProj.Task t = null;
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                id = int.Parse(dep.FromID);
                uid = int.Parse(dep.FromUID);
                name = dep.FromName;
                t = dep.From;
            }
            if (depDir == MSPDependencyDirection.Successor)
            {
                id = int.Parse(dep.ToID);
                uid = int.Parse(dep.ToUID);
                name = dep.ToName;
                t = dep.To;
            }

            retVal.Add($"Dependency ID", id);
            retVal.Add($"Dependency UID", uid);
            retVal.Add($"Dependency Name", name);
            retVal.Add($"Dependency Link Type", dep.Type.DescriptionAttr());
            retVal.Add($"Dependency Lag", dep.FormattedLag);
            retVal.Add($"Dependency Driving Slack", dep.DrivingSlack);

            // Without a far-side task only the fixed columns are returned.
            if (t == null) { return retVal; }

            // Reflection picks the public properties whose type is assignable to IMSPField and
            // whose names begin with "Dependency". Each non-null field becomes a column named
            // "Dependency " plus its display name, left empty when reading fails. A column name
            // already present is skipped.
            List<IMSPField> fieldValue = this.GetType()
                .GetProperties()
                .Where(x => typeof(IMSPField).IsAssignableFrom(x.PropertyType) && x.Name.StartsWith("Dependency"))
                .Select(x => x.GetValue(this) as IMSPField)
                .ToList();
            foreach (IMSPField prop in fieldValue)
            {
                if (prop.IsNull) { continue; }
                string val = string.Empty;
                try
                {
                    val = t.GetField(prop.FieldConstant);
                }
                catch { }
                string colName = $"Dependency {prop.DisplayName}";

                if (!retVal.ContainsKey(colName))
                {
                    retVal.Add(colName, val);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Writes a bold header row merged across the table's width, then the table with its own
        /// header row, and returns in lastRow the row just below the table. With curRow 1 and three
        /// data rows, the header is row 1, column headers row 2, data rows 3 to 5, and lastRow is
        /// 6. An empty table writes nothing and returns curRow.
        /// </summary>
        private void CreateExcelExportSection(ExcelWorksheet ws, int curRow, string sectionHeader, DataTable dependencyTracerDataTable, out int lastRow)
        {
            lastRow = curRow;

            if (dependencyTracerDataTable.Rows.Count == 0) { return; }

            // Create Header Row for Section
            ExcelRange hR = ws.Cells[lastRow, 1, lastRow, dependencyTracerDataTable.Columns.Count];
            hR.Value = sectionHeader;
            hR.Style.Font.Bold = true;
            hR.Merge = true;
            lastRow += 1;

            // Create Table
            var table = ws.Cells[lastRow, 1].LoadFromDataTable(dependencyTracerDataTable, true, OfficeOpenXml.Table.TableStyles.Medium18);
            // A single-row table is shown without filter buttons.
            if (dependencyTracerDataTable.Rows.Count == 1)
            {
                table.AutoFilter = false;
            }
            lastRow += dependencyTracerDataTable.Rows.Count + 1;
        }

        /// <summary>
        /// Column names map either to a PjField read from a task or to a _dependencyField read from
        /// the link. The parent table has exactly one row. The dependency tables have one row per
        /// checked link, with PjField columns read from the far-side task.
        /// </summary>
        private DataTable BuildDependencyTracerDataTable(_dependencyTracerTable tableType)
        {
            Dictionary<string, Enum> tableProperties = new Dictionary<string, Enum>();
            AddTablePropertyToDictionary(tableProperties, DTSettings.ShowID, PjField.pjTaskID);
            AddTablePropertyToDictionary(tableProperties, DTSettings.ShowUniqueID, PjField.pjTaskUniqueID);
            AddTablePropertyToDictionary(tableProperties, DTSettings.ShowName, PjField.pjTaskName);
            if (tableType == _dependencyTracerTable.selectedTask)
            {
                AddTablePropertyToDictionary(tableProperties, SelectedTaskTableAdditionalField1.Visible, SelectedTaskTableAdditionalField1.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, SelectedTaskTableAdditionalField2.Visible, SelectedTaskTableAdditionalField2.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, SelectedTaskTableAdditionalField3.Visible, SelectedTaskTableAdditionalField3.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, SelectedTaskTableAdditionalField4.Visible, SelectedTaskTableAdditionalField4.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, SelectedTaskTableAdditionalField5.Visible, SelectedTaskTableAdditionalField5.FieldConstant);
                // These five fields are always added for the parent table, matching the ones
                // SetSelectedTaskAdditionalFields strips from the additional fields.
                AddTablePropertyToDictionary(tableProperties, true, PjField.pjTaskType);
                AddTablePropertyToDictionary(tableProperties, true, PjField.pjTaskDuration);
                AddTablePropertyToDictionary(tableProperties, true, PjField.pjTaskPercentComplete);
                AddTablePropertyToDictionary(tableProperties, true, PjField.pjTaskConstraintType);
                AddTablePropertyToDictionary(tableProperties, true, PjField.pjTaskConstraintDate);

            }
            else
            {
                AddTablePropertyToDictionary(tableProperties, DTSettings.ShowRelationshipType, _dependencyField.type);
                AddTablePropertyToDictionary(tableProperties, DTSettings.ShowLag, _dependencyField.lag);
                AddTablePropertyToDictionary(tableProperties, DTSettings.ShowDrivingSlack, _dependencyField.drivingSlack);

                AddTablePropertyToDictionary(tableProperties, DependencyTablesAdditionalField1.Visible, DependencyTablesAdditionalField1.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, DependencyTablesAdditionalField2.Visible, DependencyTablesAdditionalField2.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, DependencyTablesAdditionalField3.Visible, DependencyTablesAdditionalField3.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, DependencyTablesAdditionalField4.Visible, DependencyTablesAdditionalField4.FieldConstant);
                AddTablePropertyToDictionary(tableProperties, DependencyTablesAdditionalField5.Visible, DependencyTablesAdditionalField5.FieldConstant);
            }
            DataTable dt = new DataTable();
            
            foreach(string s in tableProperties.Keys)
            {
                dt.Columns.Add(s, typeof(string));
            }

            // for the selectedTask, there will only ever be one line of fields outputed
            if (tableType == _dependencyTracerTable.selectedTask)
            {
                DataRow newRow = dt.NewRow();
                foreach (KeyValuePair<string, Enum> item in tableProperties)
                {
                    newRow[item.Key] = ActivelySelectedTask[0].Task.GetField((PjField)item.Value);
                }
                dt.Rows.Add(newRow);
            }
            else
            {
                // Determine if dependency is for Predecessor or Successor
                IEnumerable<MSPTaskDependency> dependencies;
                if (tableType == _dependencyTracerTable.predecessors)
                {
                    dependencies = ActivelySelectedTaskPredecessors;
                }
                else
                {
                    dependencies = ActivelySelectedTaskSuccessors;
                }
                foreach (MSPTaskDependency dep in dependencies)
                {
                    // Unchecked links are left out of the simple sheet, though the raw sheet still
                    // lists them.
                    if (!dep.IsChecked) { continue; }
                    DataRow dr = dt.NewRow();
                    foreach (KeyValuePair<string, Enum> item in tableProperties)
                    {
                        // Each column is filled according to its entry's enum type: task fields
                        // come from the far-side task, and link columns come from the link's type
                        // description, formatted lag or driving slack.
                        if (item.Value.GetType() == typeof(PjField))
                        {
                            MsoProj.Task t = null;
                            if (tableType == _dependencyTracerTable.predecessors)
                            {
                                t = dep.From;
                            }
                            else
                            {
                                t = dep.To;
                            }
                            dr[item.Key] = t.GetField((PjField)item.Value);
                        }
                        if (item.Value.GetType() == typeof(_dependencyField))
                        {
                            switch ((_dependencyField)item.Value)
                            {
                                case _dependencyField.type:
                                    dr[item.Key] = dep.Type.DescriptionAttr();
                                    break;
                                case _dependencyField.lag:
                                    dr[item.Key] = dep.FormattedLag;
                                    break;
                                case _dependencyField.drivingSlack:
                                    dr[item.Key] = dep.DrivingSlack;
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                    dt.Rows.Add(dr);
                }
            }
            return dt;
        }

        /// <summary>
        /// Adds nothing when test is false. A PjField is keyed by the field name Project returns
        /// for it, and a _dependencyField by its description attribute.
        /// </summary>
        private void AddTablePropertyToDictionary<T>(Dictionary<string, Enum> props, bool test, T field) where T: Enum
        {
            if (test)
            {
                if (typeof(T) == typeof(PjField))
                {
                    PjField pF = (PjField)(object)field;
                    // Column names come from field display names; when two settings name the same
                    // field, only the first column is kept.
                    string pFName = _mspHelper.Application.FieldConstantToFieldName(pF);
                    if (!props.ContainsKey(pFName))
                    {
                        props.Add(pFName, pF);
                    }
                }
                if (typeof(T) == typeof(_dependencyField))
                {
                    props.Add(field.DescriptionAttr(), field);
                }
            }
        }

#endregion Commands

        /// <summary>
        /// Unhooks this model's events and the settings' events before releasing anything, so no
        /// handler runs against collections being cleared; each dependency object is disposed
        /// before its collection is emptied.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
            DTSettings.UnhookEvents();
            SelectedTask?.Dispose();
            ActivelySelectedTask.Clear();
            ActivelySelectedTaskPredecessors.ForEach(x => { x.Dispose(); });
            ActivelySelectedTaskPredecessors.Clear();
            ActivelySelectedTaskSuccessors.ForEach(x => { x.Dispose(); });
            ActivelySelectedTaskSuccessors.Clear();
        }
    }
}
