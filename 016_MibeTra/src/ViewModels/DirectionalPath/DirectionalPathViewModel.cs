/*
 * Drives the directional path dialog. It shows the name of the current selection, lets the user
 * run a predecessor, successor or two-way analysis on the selected tasks, and sets the analyze
 * button icon from the chosen direction. The controller's Settings object is passed to the base
 * class, so _pathSettings and _dpController.Settings are the same instance. A run checks that 1 to
 * 10 tasks are selected and builds one path per task. It highlights only the first path, publishes
 * all of them, and can then navigate to the analysis tab. IsBusy is set for the duration of the
 * run, which also disables the base run command.
 */
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using System;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms;
using CyraVik.Common.Logging;
using MibeTra.ViewModels.DependencyAnalysis;
using Application = Microsoft.Office.Interop.MSProject.Application;
using MSProject = Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;
using System.Collections.Generic;
using MibeTra.Models;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathViewModel : DependencyPathToolViewModelBase<DirectionalPathSettings>
    {
        #region Properties
        public string SelectedActivityName
        {
            get => _selectedActivityName;
            set => SetProperty(ref _selectedActivityName, value);
        }

        public bool ShowButtonSnakeBorder
        {
            get => _showSnakeButtonBorder;
            set => SetProperty(ref _showSnakeButtonBorder, value);
        }

        public string AnalyzeButtonIconName
        {
            get => _analyzeButtonIconName;
            set => SetProperty(ref _analyzeButtonIconName, value);
        }

        #endregion

        #region Constructor
        public DirectionalPathViewModel(IMSPHelper mspHelper, DirectionalPathController dpController, IEventAggregator eventAggregator,
            IRegionManager regionManager, ISSILogger logger)
            : base(mspHelper, eventAggregator, regionManager, dpController.Settings, "DirectionalPath", logger)
        {
            Title = "BRASATEC Directional Path Tool";
            _dpController = dpController;
            ShowButtonSnakeBorder = false;
            // The initial icon matches the Predecessors direction. OnDialogOpened recomputes it
            // from the actual settings.
            AnalyzeButtonIconName = "LongArrowLeft";
        }
        #endregion

        #region Private Methods
        private void _pathSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only a change to PathDirection affects the icon. Other settings changes are ignored.
            if (e.PropertyName == nameof(_pathSettings.PathDirection))
                SetAnalysisButtonIcon();
        }

        private void SetAnalysisButtonIcon()
        {
            // A direction outside the three listed cases leaves the current icon unchanged.
            switch (_pathSettings.PathDirection)
            {
                case DirectionalPathDirection.Predecessors:
                    AnalyzeButtonIconName = "LongArrowLeft";
                    break;
                case DirectionalPathDirection.Successors:
                    AnalyzeButtonIconName = "LongArrowRight";
                    break;
                case DirectionalPathDirection.Both:
                    AnalyzeButtonIconName = "ArrowsH";
                    break;
            }
        }

        private void Application_WindowSelectionChange(MSProject.Window Window, MSProject.Selection sel, object selType)
        {
            GetSelectedActivityName();
        }

        private void GetSelectedActivityName()
        {
            // The selection is checked for tasks before ActiveSelection.Tasks is read. If that
            // read still throws, the same placeholder text is shown.
            if (!_mspHelper.Application.ActiveSelectionHasTasks())
            {
                SelectedActivityName = "No task(s) currently selected";
                return;
            }

            MSProject.Tasks tasks;
            int numTasks;
            try
            {
                tasks = _mspHelper.Application.ActiveSelection.Tasks;
                numTasks = tasks.Count;
            }
            catch (Exception)
            {
                SelectedActivityName = "No task(s) currently selected";
                return;
            }

            // With two or more tasks selected, no single name is shown.
            if (numTasks > 1)
            {
                SelectedActivityName = "Various";
                return;
            }

            try
            {
                // Microsoft Project collections are 1-based, so index 1 is the only selected task.
                SelectedActivityName = tasks[1].Name;
            }
            catch (Exception)
            {
                SelectedActivityName = "Invalid task selected";
            }
        }
        #endregion

        #region Command Methods
        protected override void ExecuteRunPathAnalysisCommand()
        {
            var tasksToRunAnalysisOn = _mspHelper.Application.SelectedTasks();
            // Zero selected tasks and more than 10 selected tasks are rejected before IsBusy is
            // set, so no cleanup is needed on those paths.
            if (tasksToRunAnalysisOn.Length == 0)
            {
                MessageBox.Show("No activities were selected. Please select at least one task to run the analysis on."
                    , "BRASATEC Tools"
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Hand);
                return;
            }

            if (tasksToRunAnalysisOn.Length > 10)
            {
                MessageBox.Show("A maximum of 10 activites can be analyzed at a time. Please select no more than 10 activities and try again."
                    , "BRASATEC Tools"
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Hand);
                return;
            }

            // IsBusy is raised first so the commands that observe it are disabled while the
            // project is being traversed.
            IsBusy = true;
            _mspHelper.Optimizer.OptimizeStart(false);
            try
            {
                var multiPaths = new List<MultiDirectionalPath>();
                // One path is computed per selected task, in selection order. For example, 3
                // selected tasks give 3 entries in multiPaths.
                foreach (var t in tasksToRunAnalysisOn)
                {
                    var multiDirectionalPath = _dpController.GetDirectionalPath(t);
                    multiPaths.Add(multiDirectionalPath);
                }
                
                // Only the path of the first selected task is displayed, and the negative driving
                // slack check below also uses only that path.
                _dpController.ShowDirectionalPath(multiPaths[0]);

                if (multiPaths[0].HasNegativeDrivingSlack)
                {
                    DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
                }
                // All paths are published, including those that are not displayed, for listeners
                // such as the analysis view.
                _ea.GetEvent<DirectionalPathRanEvent>().Publish(multiPaths);

                if (_dpController.Settings.AutomaticallyNavigateToPathAnalysisTab)
                {
                    _rm.RequestNavigate("DirectionalPath", "DirectionalPathAnalysis");
                }
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured while running the Directional Path Analysis"
                    , "BRASATEC Tools"
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Hand);
            }
            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;
        }
        #endregion

        public override void OnDialogOpened(IDialogParameters parameters)
        {
            base.OnDialogOpened(parameters);

            // The icon is set after the base has bound the settings to the active project, so it
            // reflects the direction currently stored in the settings.
            SetAnalysisButtonIcon();
        }

    }
}
