/*
 * Holds the result of a connecting path analysis between a start and an end task and shows it in
 * the analysis view. A ConnectingPathRanEvent delivers a computed path. SetNewConnectingPath
 * stores it, rebuilds DependencyPathTasks sorted by finish, start and ID, and copies the start and
 * end UIDs and names into properties. If the setting asks for it, the "ConnectingPath" region then
 * navigates to the analysis view. The recalculate, show, export and go-to commands all read the
 * stored path or its UIDs. When the tool-closed event arrives, the current path is disposed and
 * both event subscriptions are removed.
 */
#region Namespaces

using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows;
using TalteRo.DependencyAnalysis;
using TalteRo;
using CyraVik.Common.ProgressIndication;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;
using MibeTra.Events;
using System.Diagnostics;
using MibeTra.ViewModels.DependencyAnalysis;
using System.Windows.Forms;
using TalteRo.DependencyAnalysis.ConnectingPath;
using CyraVik.Common.Logging;
using CyraVik.Common.Forms.Views;
using MibeTra.Models;
using CyraVik.Common.Extensions;

#endregion

namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathAnalysisViewModel : DependencyPathToolAnalysisViewModelBase<ConnectingPathTaskModel>
    {
        #region Properties

        /// <summary>
        /// Assigned in SetNewConnectingPath and disposed when the tool closes; the show, export and
        /// go-to commands all read it.
        /// </summary>
        public TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath CurrentConnectingPath
        {
            get
            {
                return _currentConnectingPath;
            }
            set
            {
                SetProperty(ref _currentConnectingPath, value);
            }
        }
        /// <summary>
        /// Kept as text for binding; recalculation turns it back into a task with int.Parse.
        /// </summary>
        public string StartTaskUID
        {
            get
            {
                return _startTaskUID;
            }
            set
            {
                SetProperty(ref _startTaskUID, value);
            }
        }
        public string StartTaskName
        {
            get
            {
                return _startTaskName;
            }
            set
            {
                SetProperty(ref _startTaskName, value);
            }
        }
        public string EndTaskUID
        {
            get
            {
                return _endTaskUID;
            }
            set
            {
                SetProperty(ref _endTaskUID, value);
            }
        }
        public string EndTaskName
        {
            get
            {
                return _endTaskName;
            }
            set
            {
                SetProperty(ref _endTaskName, value);
            }

        }
        /// <summary>
        /// Copies the controller setting at the moment the path was set, so later changes in the
        /// options view do not alter it until the next path arrives.
        /// </summary>
        public bool WasDrivingSlackFromStartCalculated
        {
            get
            {
                return _wasDrivingSlackFromStartCalculated;
            }
            set
            {
                SetProperty(ref _wasDrivingSlackFromStartCalculated, value);
            }
        }
        public bool WasDrivingSlackToEndCalculated
        {
            get
            {
                return _wasDrivingSlackToEndCalculated;
            }
            set
            {
                SetProperty(ref _wasDrivingSlackToEndCalculated, value);
            }
        }
        #endregion

        #region Constructor 
        public ConnectingPathAnalysisViewModel(MSProjectUtilities.IMSPHelper mspHelper, CyraVik.Common.EPPlusExcelUtilities.ISSIExcelHelper xlHelper, IEventAggregator ea, 
            IProgressKeeper pk, IRegionManager rm, ConnectingPathController cpController, ISSILogger logger, CyraVik.Common.IAldeTix brasatecApp) : base (mspHelper, xlHelper, ea, pk, rm, logger)
        {
            // Exports go under the install directory, in Exports\Connecting Paths.
            _exportDirectory = new DirectoryInfo(Path.Combine(brasatecApp.InstallDirectory, "Exports", "Connecting Paths"));
            _cpController = cpController;

            // Makes the go-to command check CanExecute again whenever IsBusy changes, so it is
            // disabled while a recalculation runs.
            GoToConnectingPathPointCommand.ObservesProperty(() => IsBusy);
            _ea.GetEvent<ConnectingPathRanEvent>().Subscribe(OnConnectingPathRan);
            _ea.GetEvent<ConnectingPathToolClosedEvent>().Subscribe(OnConnectingPathToolClosed);
        }
        #endregion

        /// <summary>
        /// Runs once per tool close; after it, this instance no longer reacts to new runs or
        /// closes.
        /// </summary>
        private void OnConnectingPathToolClosed()
        {
            CurrentConnectingPath?.Dispose();

            _ea.GetEvent<ConnectingPathRanEvent>().Unsubscribe(OnConnectingPathRan);
            _ea.GetEvent<ConnectingPathToolClosedEvent>().Unsubscribe(OnConnectingPathToolClosed);
        }

        private void SetNewConnectingPath(TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath path)
        {
            // A null path is ignored, so the previous path, table and labels stay as they were.
            if (path == null)
                return;

            CurrentConnectingPath = path;

            // DependencyPathTasks is an ObservableCollection, so we can't just make a new list and be done with it. We have to clear it and add to it.
            DependencyPathTasks.Clear();
            
            //to sort by Finish then Start then ID:
            ((from pt in path.PathTasks orderby pt.Finish, pt.Start, pt.PathTask.ID select pt).ToList()).ForEach(pt =>
            {
                // Each path task becomes one ConnectingPathTaskModel row. Rows are appended in
                // sorted order, so two tasks with the same finish appear earlier start first.
                DependencyPathTasks.Add(ConnectingPathTaskModel.FromConnectingPathTask(pt));
            });

            StartTaskUID = path.Start.UniqueID.ToString();
            StartTaskName = path.Start.PointTask.Name;
            EndTaskUID = path.End.UniqueID.ToString();
            EndTaskName = path.End.PointTask.Name;
            // Both flags come from the controller settings at this moment, not from the path
            // itself.
            WasDrivingSlackFromStartCalculated = _cpController.Settings.CalculateDrivingSlackFromStartTask;
            WasDrivingSlackToEndCalculated = _cpController.Settings.CalculateDrivingSlackToEndTask;

            // IsPathSet is what lets the go-to command act.
            IsPathSet = true;
        }

        private void OnConnectingPathRan(TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath path)
        {
            SetNewConnectingPath(path);

            // Navigation happens only when this setting is true; otherwise the table updates
            // without switching views.
            if (_cpController.Settings.AutomaticallyNavigateToPathAnalysisTab == true)
            {
                _rm.RequestNavigate("ConnectingPath", "ConnectingPathAnalysis");
            }            
        }

        protected override void ExecuteRecalculateDependencyPathCommand()
        {
            // Tasks are looked up in whichever project is active now.
            var activeProject = _mspHelper.Application.ActiveProject;
            Microsoft.Office.Interop.MSProject.Task startTask, endTask;
            // Tasks are found here by the parsed Unique ID; a COMException means at least one
            // task no longer resolves, and the command stops before IsBusy is set.
            try
            {
                startTask = activeProject.Tasks.UniqueID[int.Parse(StartTaskUID)];
                endTask = activeProject.Tasks.UniqueID[int.Parse(EndTaskUID)];
            }
            catch (COMException)
            {
                System.Windows.Forms.MessageBox.Show("One or both of the Unique IDs are no longer valid tasks in the active project.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                return;
            }

            // IsBusy is raised only after both tasks resolve, so a lookup failure never leaves the
            // view busy.
            IsBusy = true;

            // Paired with OptimizeEnd below. The catch block swallows errors, so that call and the
            // IsBusy reset still run when the calculation throws.
            _mspHelper.Optimizer.OptimizeStart(true);
            try
            {
                // A null result means no chain links the two tasks, and the current path is kept.
                var path = _cpController.GetConnectingPath2(activeProject, startTask, endTask);
                

                if (path == null)
                {
                    System.Windows.Forms.MessageBox.Show("The two activities are no longer connected to each other through any chain.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
                else
                {
                    SetNewConnectingPath(path);
                    // The new path replaces the table first, then is shown in the project.
                    _cpController.ShowConnectingPath(path);
                    // A path with negative driving slack also gets the out-of-sequence
                    // dependencies message.
                    if (path.HasNegativeDrivingSlack == true)
                    {
                        DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Only the message and stack trace are logged; the user sees a generic error box.
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }

            _mspHelper.Optimizer.OptimizeEnd();
            
            IsBusy = false;            
        }        

        protected override void ExecuteShowDependencyPathCommand()
        {
            // Passes false where recalculation passes true; otherwise it is the same optimize, try
            // and log pattern.
            _mspHelper.Optimizer.OptimizeStart(false);
            
            try
            {
                _cpController.ShowConnectingPath(CurrentConnectingPath);
            }
            catch (System.Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }

            _mspHelper.Optimizer.OptimizeEnd();            
        }

        protected override void ExecuteExportDependencyPathToExcelCommand()
        {
            // One entry named "Connecting Path Export" holding the current table rows.
            var data = new Dictionary<string, IEnumerable<dynamic>>
            {
                {"Connecting Path Export", DependencyPathTasks }                
            };

            // With start UID 12 and end UID 40, the name begins
            // "12-to-40_Connecting_Path_Analysis_" and then gives the year, month, day, hour,
            // minute and second joined by dashes, with no zero padding. Each part reads
            // DateTime.Now separately.
            var fileName = $"{CurrentConnectingPath.Start.UniqueID}-to-{CurrentConnectingPath.End.UniqueID}_Connecting_Path_Analysis_{System.DateTime.Now.Year}-{System.DateTime.Now.Month}-{System.DateTime.Now.Day}-{System.DateTime.Now.Hour}-{System.DateTime.Now.Minute}-{System.DateTime.Now.Second}";
            ExportDataToExcel(data, fileName);
        }

        #region Commands
        public DelegateCommand<string> GoToConnectingPathPointCommand
        {
            get
            {
                // Created on first access and reused afterwards.
                return _goToConnectingPathPointCommand = _goToConnectingPathPointCommand ?? new DelegateCommand<string>(ExecuteGoToConnectingPathPointCommand, CanExecuteGoToConnectingPathPointCommand);
            }
        }

        /// <summary>
        /// The parameter is lowercased, so "Start" and "END" both match; any other value does
        /// nothing.
        /// </summary>
        private void ExecuteGoToConnectingPathPointCommand(string parameter)
        {
            if (IsPathSet == false)
                return;

            var repPoint = parameter.ToLower();
            switch (repPoint)
            {
                case "start":
                    GoToTask(CurrentConnectingPath.Start.PointTask);
                    break;
                case "end":
                    GoToTask(CurrentConnectingPath.End.PointTask);
                    break;
            }
        }
        /// <summary>
        /// Enabled only while no recalculation is running.
        /// </summary>
        private bool CanExecuteGoToConnectingPathPointCommand(string parameter)
        {
            return !IsBusy;
        }

        #endregion
    }

}
