/*
 * Shows directional path results for Microsoft Project tasks and runs a drag analysis over the
 * selected path's backward primary path. When a run event delivers new paths, the view model
 * stores them and selects the first one. Each selection builds task models for the grid, and these
 * are cached by focus-point UniqueID so that reselecting a path reuses its collection. Recalculate
 * reruns the controller for the selected focus task and drops that cache entry, Show redraws the
 * selected path, and Export writes the current task models to Excel. When the tool-closed event
 * arrives, the paths are disposed and both event subscriptions are removed.
 */
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;
using MibeTra.Models;
using MibeTra.ViewModels.DependencyAnalysis;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Practices.ObjectBuilder2;
using CyraVik.Common;
using MibeTra.Events;
using MessageBox = System.Windows.Forms.MessageBox;
using PjFormatUnit = Microsoft.Office.Interop.MSProject.PjFormatUnit;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathAnalysisViewModel : DependencyPathToolAnalysisViewModelBase<DirectionalPathTaskModel>
    {
        public ObservableCollection<MultiDirectionalPath> DirectionalPaths
        {
            get => _directionalPaths;
            set => SetProperty(ref _directionalPaths, value);
        }

        public MultiDirectionalPath SelectedDirectionalPath
        {
            get => _selectedDirectionalPath;
            set => SetProperty(ref _selectedDirectionalPath, value);
        }

        /// <summary>
        /// Set true only for the duration of ExecuteRunDragAnalysisCommand, alongside IsBusy.
        /// </summary>
        public bool IsRunningDragAnalysis
        {
            get => _isRunningDragAnalysis;
            set => SetProperty(ref _isRunningDragAnalysis, value);
        }

        public DirectionalPathAnalysisViewModel(IMSPHelper mspHelper, ISSIExcelHelper xlHelper, IEventAggregator ea,
            IProgressKeeper pk, IRegionManager rm, DirectionalPathController dpController, ISSILogger logger,
            IAldeTix ssiApp)
            : base(mspHelper, xlHelper, ea, pk, rm, logger)
        {
            // Maps focus-point UniqueID to the task models built for that path; it is cleared
            // whenever a new run arrives.
            _directionalPathTaskModelsDictionary = new Dictionary<int, ObservableCollection<DirectionalPathTaskModel>>();
            _directionalPaths = new ObservableCollection<MultiDirectionalPath>();

            var exportDirectoryPath = Path.Combine(ssiApp.InstallDirectory, "Exports", "Directional Paths");
            _exportDirectory = new DirectoryInfo(exportDirectoryPath);
            _dpController = dpController;

            // Makes the command re-query CanExecute whenever IsBusy changes, although
            // CanExecuteRunDragAnalysisCommand returns true regardless.
            RunDragAnalysisCommand.ObservesProperty(() => IsBusy);
            _ea.GetEvent<DirectionalPathRanEvent>().Subscribe(OnDirectionalPathRan);
            _ea.GetEvent<DirectionalPathToolClosedEvent>().Subscribe(OnDirectionalPathToolClosed);
            // Selection changes are handled through this instance's own PropertyChanged event
            // rather than in the property setter.
            PropertyChanged += DirectionalPathAnalysisViewModel_PropertyChanged;
        }

        private void OnDirectionalPathToolClosed()
        {
            // Paths are disposed before Clear, because after Clear the collection no longer holds
            // them.
            DirectionalPaths.ForEach(x => x.Dispose());
            DirectionalPaths.Clear();

            SelectedDirectionalPath = null;

            // After this, this instance no longer reacts to run or close events.
            _ea.GetEvent<DirectionalPathRanEvent>().Unsubscribe(OnDirectionalPathRan);
            _ea.GetEvent<DirectionalPathToolClosedEvent>().Unsubscribe(OnDirectionalPathToolClosed);
        }

        private void DirectionalPathAnalysisViewModel_PropertyChanged(object sender,
            PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedDirectionalPath)) OnSelectedDirectionalPathChanged();
        }

        private void OnSelectedDirectionalPathChanged()
        {
            if (SelectedDirectionalPath == null)
                return;

            // On a cache hit the stored collection is reused, so values written into it, such as
            // Drag, survive reselection.
            if (_directionalPathTaskModelsDictionary.ContainsKey(SelectedDirectionalPath.FocusPoint.UniqueID))
            {
                DependencyPathTasks = _directionalPathTaskModelsDictionary[SelectedDirectionalPath.FocusPoint.UniqueID];
                return;
            }

            var list = new List<DirectionalPathTaskModel>();
            // Sorts ascending by TraceLog; the loop below walks backwards, so the grid lists tasks
            // in descending TraceLog order.
            var tasks = SelectedDirectionalPath.GetAllPathTasks().OrderBy(pt => pt.TraceLog).ToList();

            // When both primary paths have tasks, the first forward task is removed; Remove drops
            // only its first occurrence and does nothing if it is absent.
            if (SelectedDirectionalPath.BackwardPath.PrimaryPath.PathTasks.Count > 0
                && SelectedDirectionalPath.ForwardPath.PrimaryPath.PathTasks.Count > 0)
                tasks.Remove(SelectedDirectionalPath.ForwardPath.PrimaryPath.PathTasks[0]);

            for (int i = tasks.Count - 1; i >= 0; i--)
            {
                list.Add(DirectionalPathTaskModel.FromDirectionalPathTask(tasks[i],
                    SelectedDirectionalPath.FocusPoint));
            }

            var newCollection = new ObservableCollection<DirectionalPathTaskModel>(list);
            DependencyPathTasks = newCollection;

            // Add cannot collide here, because a present key already returned above.
            _directionalPathTaskModelsDictionary.Add(SelectedDirectionalPath.FocusPoint.UniqueID, newCollection);
        }

        protected override void ExecuteRecalculateDependencyPathCommand()
        {
            // Recalculation needs a selected path with a focus task, otherwise it silently does
            // nothing.
            if (SelectedDirectionalPath == null
                || SelectedDirectionalPath.FocusPoint == null
                || SelectedDirectionalPath.FocusPoint.PointTask == null)
                return;

            // OptimizeEnd runs after the catch, so the optimizer is released even when the
            // analysis throws.
            _mspHelper.Optimizer.OptimizeStart();

            MultiDirectionalPath path = null;

            try
            {
                var task = SelectedDirectionalPath.FocusPoint.PointTask;
                path = _dpController.GetDirectionalPath(task);
                _dpController.ShowDirectionalPath(path);

                if (path.HasNegativeDrivingSlack) DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
            }
            catch (Exception e)
            {
                _logger.Log(e.Message);
                _logger.Log(e.StackTrace);
                MessageBox.Show("An error occured while running the Directional Path Analysis", "CyraVik",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            _mspHelper.Optimizer.OptimizeEnd();

            // Path is null only if GetDirectionalPath threw; if ShowDirectionalPath threw instead,
            // the new path is still selected.
            if (path == null)
                return;
            // Removing the cached models forces OnSelectedDirectionalPathChanged to rebuild them
            // from the recalculated path.
            if (_directionalPathTaskModelsDictionary.ContainsKey(path.FocusPoint.UniqueID))
                _directionalPathTaskModelsDictionary.Remove(path.FocusPoint.UniqueID);

            SelectedDirectionalPath = path;
        }

        protected override void ExecuteShowDependencyPathCommand()
        {
            _mspHelper.Optimizer.OptimizeStart();

            try
            {
                _dpController.ShowDirectionalPath(SelectedDirectionalPath);
            }
            catch (Exception e)
            {
                _logger.Log(e.Message);
                _logger.Log(e.StackTrace);
                MessageBox.Show("An error occured.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            _mspHelper.Optimizer.OptimizeEnd();

        }

        protected override void ExecuteExportDependencyPathToExcelCommand()
        {
            // The key names the worksheet and the value supplies its rows.
            var dict = new Dictionary<string, IEnumerable<object>>
            {
                {"Directional Path Export", DependencyPathTasks}
            };
            // Date parts are not zero-padded, so month 3 appears as "3", and files exported within
            // the same second share a name.
            var fileName =
                $"UID_{SelectedDirectionalPath.FocusPoint.UniqueID}_Directional_Path_Analysis_" +
                $"{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}-{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}";

            ExportDataToExcel(dict, fileName);
        }

        public DelegateCommand RunDragAnalysisCommand =>
            _runDragAnalysisCommand ?? (_runDragAnalysisCommand =
                new DelegateCommand(ExecuteRunDragAnalysisCommand, CanExecuteRunDragAnalysisCommand));

        private void ExecuteRunDragAnalysisCommand()
        {
            IsBusy = true;
            IsRunningDragAnalysis = true;
            _mspHelper.Optimizer.OptimizeStart(true);

            try
            {
                RunDragAnalysis();
            }
            catch (Exception e)
            {
                _logger.Log(e.Message);
                _logger.Log(e.StackTrace);
                MessageBox.Show("CyraVik encountered an error when running the drag analysis", "SSI Trace Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            _mspHelper.Optimizer.OptimizeEnd();
            IsRunningDragAnalysis = false;
            IsBusy = false;
        }

        public void RunDragAnalysis()
        {
            // Only tasks on the backward primary path, which is the chain driving the focus task,
            // are tested for drag.
            var driverList = SelectedDirectionalPath.BackwardPath.PrimaryPath.PathTasks;
            // Captures the focus finish before any change, as the baseline; the cast throws if
            // ScheduledFinish is not a DateTime.
            var finishDate = (DateTime) SelectedDirectionalPath.FocusPoint.PointTask.ScheduledFinish;
            var cal = SelectedDirectionalPath.FocusPoint.PointTask.TaskCalendar();
            var taskUIDs = new HashSet<int>(SelectedDirectionalPath.BackwardPath.PrimaryPath.PathTasks.Select(pt => pt.UniqueID));
            var models = new Dictionary<int, DirectionalPathTaskModel>();
            // Every model's Drag is reset to "0", so tasks skipped below show zero; Add throws if
            // two models share a UniqueID.
            foreach (var model in DependencyPathTasks)
            {
                model.Drag = 0.ToString();
                models.Add(model.UniqueID, model);
            }

            _pk.Max = driverList.Count;
            _pk.Value = 0;
            _pk.Message = "Performing Drag Analysis...";

            foreach (var driver in driverList)
            {
                // Only drivers with path driving slack of zero or less are measured, and only
                // these advance the progress bar.
                if (driver.PathDrivingSlack <= 0 && taskUIDs.Contains(driver.UniqueID))
                {
                    // The transaction groups the duration change so that the single Undo below
                    // reverts exactly that change.
                    _mspHelper.Application.OpenUndoTransaction("Changed Duration");
                    driver.PathTask.RemainingDuration = (object) 0;
                    _mspHelper.Application.CalculateProject();
                    var currentDateTime = (DateTime) SelectedDirectionalPath.FocusPoint.PointTask.ScheduledFinish;
                    
                    // Working minutes, on the focus task's calendar, by which the focus finish
                    // moved earlier; with 480-minute days, a finish one working day earlier gives
                    // 480.
                    var v = (int) _mspHelper.Application.DateDifference(currentDateTime, finishDate, cal);
                    driver.DragMinutes = v;
                    _mspHelper.Application.CloseUndoTransaction();

                    // Undoing before the next driver means each drag is measured alone against the
                    // original schedule, not cumulatively.
                    _mspHelper.Application.Undo();
                    // Throws KeyNotFoundException if a driver has no matching model in
                    // DependencyPathTasks.
                    models[driver.UniqueID].Drag = MSPDurationUtilities.ConvertDurationMinutesToDurationString(driver.DragMinutes,
                        PjFormatUnit.pjDays, _mspHelper.Application.ActiveProject);

                    _pk.IncrementProgressValue();
                }
            }
        }

        private bool CanExecuteRunDragAnalysisCommand()
        {
            return true;
        }

        private void OnDirectionalPathRan(List<MultiDirectionalPath> paths)
        {
            // Navigation to the analysis view is requested only when more than one path came back.
            if (paths.Count > 1) _rm.RequestNavigate("DirectionalPath", "DirectionalPathAnalysis");

            // The cache is cleared because the new path objects replace every earlier one.
            _directionalPathTaskModelsDictionary.Clear();
            DirectionalPaths = new ObservableCollection<MultiDirectionalPath>(paths);
            // Throws on an empty list; selecting the first path triggers building its task models.
            SelectedDirectionalPath = DirectionalPaths[0];
            IsPathSet = true;
        }
    }
}
