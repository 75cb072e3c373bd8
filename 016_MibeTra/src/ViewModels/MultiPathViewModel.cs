/*
 * Shows the trace paths from a trace analysis and lets the user pick one path and its tasks. It
 * offers commands to highlight a path, run a drag analysis on it, jump to a task and export every
 * path to an Excel workbook. Results arrive through MultiPathEvent: MultiPathRan replaces
 * TracePaths, sorts each path's tasks and selects the first path, and the PropertyChanged handler
 * then copies that path's tasks into SelectedTracePathTaskPathTasks. CanShowPath starts false and
 * becomes true after the first result, which enables the show and export commands. Long operations
 * set IsBusy and publish it on PassIsBusyEvent so the hosting window shows the same busy state.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using System.IO;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using TalteRo.DependencyAnalysis;
using MibeTra.ViewModels.TraceTools;
using System.Windows.Input;
using CyraVik.Common.EPPlusExcelUtilities;
using OfficeOpenXml;
using CyraVik.Common.Logging;
using MibeTra.Models;
using TalteRo;
using Microsoft.Win32;
using WinForms = System.Windows.Forms;
using Prism.Services.Dialogs;

namespace MibeTra.ViewModels
{
    public class MultiPathViewModel: TraceToolsViewModelBase, INavigationAware
    {
        ISSILogger _logger;

        /// <summary>
        /// False until MultiPathRan has delivered a result; ShowSelectedPathCommand and
        /// ExportToExcelCommand both return it as their CanExecute.
        /// </summary>
        bool _canShowPath;

        public bool CanShowPath
        {
            get { return _canShowPath; }
            set { SetProperty(ref _canShowPath, value); }
        }

        DelegateCommand<MouseEventArgs> _doubleClickGoToCommand;
        public DelegateCommand<MouseEventArgs> DoubleClickGoToCommand =>
            _doubleClickGoToCommand ?? (_doubleClickGoToCommand = new DelegateCommand<MouseEventArgs>(ExecuteDoubleClickGoToCommand, CanExecuteDoubleClickGoToCommand));

        DelegateCommand _ExportToExcelCommand;
        public DelegateCommand ExportToExcelCommand =>
            _ExportToExcelCommand ?? (_ExportToExcelCommand = new DelegateCommand(ExecuteExportToExcelCommand, CanExecuteExportToExcelCommand));

        TracePath _selectedTracePath;

        public TracePath SelectedTracePath
        {
            get { return _selectedTracePath; }
            set { SetProperty(ref _selectedTracePath, value); }
        }

        TracePathTask _selectedTracePathTask;

        public TracePathTask SelectedTracePathTask
        {
            get { return _selectedTracePathTask; }
            set { SetProperty(ref _selectedTracePathTask, value); }
        }
        /// <summary>
        /// Copy of the selected path's TracePathTasks, rebuilt by
        /// MultiPathViewModel_PropertyChanged whenever SelectedTracePath changes to a non-null
        /// path.
        /// </summary>
        ObservableCollection<TracePathTask> _selectedTracePathTaskPathTasks = new ObservableCollection<TracePathTask>();

        public ObservableCollection<TracePathTask> SelectedTracePathTaskPathTasks
        {
            get { return _selectedTracePathTaskPathTasks; }
            set { SetProperty(ref _selectedTracePathTaskPathTasks, value); }
        }

        DelegateCommand _showSelectedPathCommand;
        public DelegateCommand ShowSelectedPathCommand =>
            _showSelectedPathCommand ?? (_showSelectedPathCommand = new DelegateCommand(ExecuteShowSelectedPathCommand, CanExecuteShowSelectedPathCommand));

        ObservableCollection<TracePath> _tracePaths = new ObservableCollection<TracePath>();

        public ObservableCollection<TracePath> TracePaths
        {
            get { return _tracePaths; }
            set { SetProperty(ref _tracePaths, value); }
        }

        string _pathMessage;

        public string PathMessage
        {
            get { return _pathMessage; }
            set { SetProperty(ref _pathMessage, value); }
        }

        bool _isRunningDragAnalysis;

        public bool IsRunningDragAnalysis
        {
            get { return _isRunningDragAnalysis; }
            set { SetProperty(ref _isRunningDragAnalysis, value); }
        }

        IMSPIntegratedProjectHelper _integratedProjectHelper;

        public IMSPIntegratedProjectHelper IntegratedProjectHelper
        {
            get { return _integratedProjectHelper; }
            set { SetProperty(ref _integratedProjectHelper, value); }
        }

        public MultiPathViewModel(IRegionManager regionManager, 
            IEventAggregator eventAggregator, 
            ITraceToolsSettings settings,
            ITraceToolsController traceToolsController,
            IDialogService dialogService,
            IMSPHelper mspHelper,
            ISSIExcelHelper xlHelper,
            ISSILogger logger) : base(regionManager, eventAggregator, mspHelper, dialogService, settings, traceToolsController, xlHelper)
        {
            _logger = logger;
            Title = "Path Analyses";
            IntegratedProjectHelper = _mspHelper.MultiProject;

            CanShowPath = false;

            // The constructor parameter and the base class's settings field are the same object
            // here, so the label matches the current TracePathOption from the start.
            SetPathMessage(settings);

            // ObservesProperty makes Prism re-query CanExecute whenever CanShowPath raises
            // PropertyChanged, so both buttons enable as soon as the first result arrives.
            ShowSelectedPathCommand.ObservesProperty(() => CanShowPath);
            ExportToExcelCommand.ObservesProperty(() => CanShowPath);

            // MultiPathEvent is published by TraceToolsViewModelBase after a trace run that found
            // at least one path.
            _eventAggregator.GetEvent<Models.MultiPathEvent>().Subscribe(MultiPathRan);
            PropertyChanged += MultiPathViewModel_PropertyChanged;
        }

        /// <summary>
        /// Predecessor tracing is labelled as a driving-path analysis; every other direction falls
        /// through to the driven-path label.
        /// </summary>
        private void SetPathMessage(ITraceToolsSettings settings)
        {
            if (settings.TracePathOption == PathDirection.Predecessors)
            {
                PathMessage = "Run New Driving Path Analysis";
                return;
            }
            PathMessage = "Run New Driven Path Analysis";
        }

        private bool CanExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            return true;
        }

        private bool CanExecuteExportToExcelCommand()
        {
            return CanShowPath;
        }

        private bool CanExecuteShowSelectedPathCommand()
        {
            return CanShowPath;
        }

        private void ExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            
            // CanGotoTask decides from the mouse event whether the double-click navigates; only
            // then does GoToTask receive the selected row's task.
            if (CanGotoTask(parameter))
            {
                GoToTask(SelectedTracePathTask.Task);
            }
        }

        private async void ExecuteExportToExcelCommand()
        {
            // The export always targets one fixed file name on the current user's desktop, so each
            // export replaces the previous one.
            var fi = new FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "SSI Trace Path Analysis.xlsx"));

            var runExport = true;
            // An existing file is deleted first; if deletion throws, as when the workbook is still
            // open, the user is warned and nothing is exported.
            if (fi.Exists)
            {
                try
                {
                    fi.Delete();
                }
                catch (Exception)
                {
                    System.Windows.Forms.MessageBox.Show("An Excel file named SSI Trace Path Analysis.xlsx is open and must be closed in order to run this operation.", "CyraVik for Microsoft Project", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Warning);
                    runExport = false;
                }
            }
            if (runExport)
            {
                // IsBusy is published so TraceToolsViewModel, which subscribes to PassIsBusyEvent,
                // shows the same busy state.
                IsBusy = true;
                _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);
                IsExporting = true;

                // The workbook is built on a worker thread; the saved file is launched only when
                // the export reports success, and the busy flags are cleared either way.
                if (await RunExportToExcelAsync(fi))
                {
                    Process.Start(fi.FullName);
                }

                IsExporting = false;
                IsBusy = false;
                _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);
            }
        }


        DelegateCommand _runDragAnalysisCommand;
        public DelegateCommand RunDragAnalysisCommand =>
            _runDragAnalysisCommand ?? (_runDragAnalysisCommand = new DelegateCommand(ExecuteRunDragAnalysisCommand, CanExecuteRunDragAnalysisCommand));

        private void ExecuteRunDragAnalysisCommand()
        {
            IsBusy = true;
            _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);
            IsRunningDragAnalysis = true;

            // OptimizeStart and OptimizeEnd bracket the analysis; because exceptions from
            // RunDragAnalysis are caught and logged, OptimizeEnd and the busy reset still run
            // after a failure.
            _mspHelper.Optimizer.OptimizeStart(true);
            try
            {
                // With no path selected, the null-conditional call makes the command do nothing.
                SelectedTracePath?.RunDragAnalysis();
            }
            catch (Exception e)
            {
                WinForms.MessageBox.Show("CyraVik encountered an error when running the drag analysis", "SSI Trace Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                _logger.Log(e.Message);
                _logger.Log(e.StackTrace);
            }
            _mspHelper.Optimizer.OptimizeEnd();

            IsRunningDragAnalysis = false;
            IsBusy = false;
            _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);

        }

        private bool CanExecuteRunDragAnalysisCommand()
        {
            return true;
        }

        private void ExecuteShowSelectedPathCommand()
        {

            SelectedTracePath.ShowPath();
        }


        /// <summary>
        /// Receives the paths from a new trace run. With more than one path this view is navigated
        /// to even when DisableAutoNav stopped the run's own navigation; a single path relies on
        /// that navigation alone.
        /// </summary>
        private void MultiPathRan(List<TracePath> payload)
        {
            if (payload.Count > 1)
            {
                _regionManager.RequestNavigate("TraceTools", nameof(Views.MultiPath));
            }

            // A new collection replaces the old one, so earlier results are discarded rather than
            // merged.
            TracePaths = new ObservableCollection<TracePath>(payload);

            // Sorting must come before selection: setting SelectedTracePath copies the path's
            // TracePathTasks into the task grid, so selecting first would show the unsorted list.
            OrderTracePaths();
            // For an empty payload this is null, and the PropertyChanged handler then keeps the
            // previous task list.
            SelectedTracePath = TracePaths.FirstOrDefault();

            //Only enable this after the initial run
            CanShowPath = true;

            // Refreshes the label in case TracePathOption changed since construction.
            SetPathMessage(settings);
        }

        /// <summary>
        /// Only a non-null selection rebuilds the task list; clearing the selection leaves the last
        /// path's tasks in place.
        /// </summary>
        private void MultiPathViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedTracePath))
            {
                if (SelectedTracePath != null)
                {
                    SelectedTracePathTaskPathTasks = new ObservableCollection<TracePathTask>(SelectedTracePath.TracePathTasks);
                }
            }
        }

        /// <summary>
        /// Each path's task list is replaced by a new sorted list: by TraceLog first, then by task
        /// finish, then by task start. For example, two tasks with equal TraceLog and equal Finish
        /// are ordered by which one starts earlier.
        /// </summary>
        private void OrderTracePaths()
        {
            if (TracePaths != null)
            {
                foreach (var item in TracePaths)
                {
                    item.TracePathTasks = item.TracePathTasks.OrderBy(tpt => tpt.TraceLog).ThenBy(tpt => tpt.Task.Finish).ThenBy(tpt => tpt.Task.Start).ToList();
                }
            }
        }

        /// <summary>
        /// Builds one row per task of every path, in each path's current order, then writes all
        /// rows to one sheet. Any exception, from reading the task data or from saving, becomes a
        /// false result rather than reaching the caller.
        /// </summary>
        bool RunExportToExcel(FileInfo fi)
        {

            try
            {
                var listObject = new List<TracePathTaskExcelModel>();

                foreach (var tracePath in TracePaths)
                {
                    foreach (var tracePathTask in tracePath.TracePathTasks)
                    {
                        // Slack and drag minutes are divided by the minutes per day of the task's
                        // own calendar, so 960 minutes on a 480-minute calendar exports as 2.
                        var minutesPerday = tracePathTask.Task.TaskCalendar().MinutesPerDay(tracePathTask.Task);
                        var model = new TracePathTaskExcelModel()
                        {
                            FocusTaskName = tracePath.PathFocusTask.Name,
                            FocusTaskUID = _mspHelper.MultiProject.GetTaskUID(tracePath.PathFocusTask),
                            TaskName = tracePathTask.Task.Name,
                            UniqueID = _mspHelper.MultiProject.GetTaskUID(tracePathTask.Task),
                            Start = tracePathTask.Task.Start,
                            Finish = tracePathTask.Task.Finish,
                            DrivingSlackValue = tracePathTask.DrivingSlackMinutesToFocusTask / minutesPerday,
                            TraceLogValue = tracePathTask.TraceLog
                        };

                        // Drag values exist only after RunDragAnalysis has run for that path;
                        // until then the cell shows NA.
                        if (tracePath.DragHasBeenAnalyzed)
                        {
                            model.DragValue = (tracePathTask.DragMinutes / minutesPerday);
                        }
                        else
                        {
                            model.DragValue = "NA";
                        }

                        listObject.Add(model);
                    }
                }

                // The package is opened on the target path, which the caller has already cleared,
                // and saved once after the sheet is built.
                using (var ep = new ExcelPackage(fi))
                {
                    _xlHelper.CreateExcelSheetFromList(listObject, ep, "Trace Paths Export");
                    ep.Save();
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Task.Run moves the synchronous export off the UI thread so the view stays responsive
        /// while the workbook is written.
        /// </summary>
        private Task<bool> RunExportToExcelAsync(FileInfo fi)
        {
            return Task.Run(() =>
            {
                return RunExportToExcel(fi);
            });
        }

        #region Interface INavigationAware

        /// <summary>
        /// Returning true makes Prism reuse this existing instance on every navigation to the view,
        /// so loaded paths survive navigation; both navigation callbacks do nothing.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
        }

        public void OnNavigatedTo(NavigationContext navigationContext)
        {
        }

        #endregion

    }
}
