/*
 * Provides the shared base for views that list the tasks found by a dependency path analysis in a
 * data grid, with TModel as the row type. Four commands are created lazily on first access and are
 * enabled only while IsBusy is false. The constructor makes each command observe IsBusy, so the
 * buttons re-evaluate whenever a run starts or ends. Derived classes supply the recalculate, show
 * and export actions. The double-click command maps the selected row back to a live Microsoft
 * Project task by its unique ID. The result collection, the selected row and the IsPathSet flag
 * are bindable properties raised through SetProperty.
 */
using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Forms;
using CyraVik.Common.ProgressIndication;
using MibeTra.Models;
using Application = Microsoft.Office.Interop.MSProject.Application;
using Microsoft.Office.Interop.Excel;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using CyraVik.Common.Logging;
using System.IO;
using TalteRo.DependencyAnalysis;
using CyraVik.Common.Extensions;
using MSProject = Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace MibeTra.ViewModels.DependencyAnalysis
{
    public abstract partial class DependencyPathToolAnalysisViewModelBase<TModel> : MSPDataGridViewModelBase, INavigationAware
        where TModel : DependencyPathTaskModel
    {
        #region Command Props
        protected abstract void ExecuteRecalculateDependencyPathCommand();
        protected abstract void ExecuteShowDependencyPathCommand();
        protected abstract void ExecuteExportDependencyPathToExcelCommand();
        /// <summary>
        /// The command is built on first read and cached, so the ObservesProperty call in the
        /// constructor and any bindings all refer to the same instance.
        /// </summary>
        public DelegateCommand RecalculateDependencyPathCommand => _recalculateDependencyPathCommand 
            ?? (_recalculateDependencyPathCommand = new DelegateCommand(ExecuteRecalculateDependencyPathCommand, CanExecuteRecalculateDependencyPathCommand));

        private bool CanExecuteRecalculateDependencyPathCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand ShowDependencyPathCommand => _showDependencyPathCommand 
            ?? (_showDependencyPathCommand = new DelegateCommand(ExecuteShowDependencyPathCommand, CanExecuteShowDependencyPathCommand));

        private bool CanExecuteShowDependencyPathCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand<MouseEventArgs> DoubleClickGoToCommand => _doubleClickGoToCommand 
            ?? (_doubleClickGoToCommand = new DelegateCommand<MouseEventArgs>(ExecuteDoubleClickGoToCommand, CanExecuteDoubleClickGoToCommand));

        /// <summary>
        /// The double-click runs only when CanGotoTask accepts the mouse event and a selected row
        /// resolves to a task in the active project.
        /// </summary>
        private void ExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            if (!CanGotoTask(parameter))
                return;
            
            Task task = null;
            // Any failure here ends the lookup silently. That includes having no active project, a
            // null selection, or an ID missing from the project. In each case task stays null and
            // the method returns.
            try
            {
                // The lookup is by UniqueID rather than row position, so it still works when the
                // grid order differs from the project's task order.
                task = _mspHelper.Application.ActiveProject.Tasks.UniqueID[SelectedDependencyPathTask.UniqueID];
                
            }
            catch (Exception)
            {
                // ignored
            }
            
            if (task == null)
                return;
            
            GoToTask(task);
        }

        private bool CanExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            return !IsBusy;
        }


        public DelegateCommand ExportDependencyPathToExcelCommand => _exportDependencyPathToExcelCommand 
            ?? (_exportDependencyPathToExcelCommand = new DelegateCommand(ExecuteExportDependencyPathToExcelCommand, CanExecuteExportDependencyPathToExcelCommand));
        private bool CanExecuteExportDependencyPathToExcelCommand()
        {
            return !IsBusy;
        }
        #endregion

        #region Navigation
        public void OnNavigatedTo(NavigationContext navigationContext)
        {
        }

        /// <summary>
        /// Returning true lets Prism reuse this same instance for every navigation to the region,
        /// which keeps the loaded results.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
        }
        #endregion

        #region Constructor
        protected DependencyPathToolAnalysisViewModelBase(IMSPHelper mspHelper, ISSIExcelHelper xlHelper, IEventAggregator ea
            , IProgressKeeper pk, IRegionManager rm, ISSILogger logger) : base(mspHelper, xlHelper)
        {
            // The collection starts empty rather than null, so the grid can bind before any
            // analysis has run.
            _dependencyPathTasks = new ObservableCollection<TModel>();
            Title = "Path Analysis";
            _ea = ea;
            _pk = pk;
            _rm = rm;
            _logger = logger;

            // Without these observations the CanExecute methods would be read only once, and the
            // commands would stay enabled during a run.
            ShowDependencyPathCommand.ObservesProperty(() => IsBusy);
            RecalculateDependencyPathCommand.ObservesProperty(() => IsBusy);
            DoubleClickGoToCommand.ObservesProperty(() => IsBusy);
            ExportDependencyPathToExcelCommand.ObservesProperty(() => IsBusy);
        }
        #endregion

        #region Properties
        public bool IsPathSet
        {
            get => _isPathSet;
            set => SetProperty(ref _isPathSet, value);
        }

        public ObservableCollection<TModel> DependencyPathTasks
        {
            get => _dependencyPathTasks;
            set => SetProperty(ref _dependencyPathTasks, value);
        }

        public TModel SelectedDependencyPathTask
        {
            get => _selectedDependencyPathTask;
            set => SetProperty(ref _selectedDependencyPathTask, value);
        }
        #endregion
    }
}
