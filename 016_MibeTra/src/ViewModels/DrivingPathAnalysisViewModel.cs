/*
 * View model for a trace-path options panel over the active Microsoft Project project. The
 * constructor copies stored trace settings into bindable properties, and a single PropertyChanged
 * handler writes later user changes back to those settings. The auto-navigation flag is kept under
 * a per-user registry key. A command shows all tasks, clearing the current grouping either after a
 * remembered answer or after asking in a Yes/No dialog. The initial values are loaded before the
 * handler is attached, so loading them does not write anything back.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.Extensions;
using TalteRo;
using TalteRo.DependencyAnalysis;
using CyraVik.Common.EPPlusExcelUtilities;
using MibeTra.Views;
using System;
using System.Linq;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;
using System.Windows;
using System.Windows.Controls;
using MibeTra.ViewModels.TraceTools;
using Prism.Ioc;
using CyraVik.WPF.Extended;
using CyraVik.Common.Registry;

namespace MibeTra.ViewModels
{
    public partial class DrivingPathAnalysisViewModel : TraceToolsViewModelBase, INavigationAware, IActiveAware
    {

        /// <summary>
        /// Part of IActiveAware; the IsActive setter shown here raises only PropertyChanged.
        /// </summary>
        public event EventHandler IsActiveChanged;

        #region Properties

        public SecondaryPathOption SelectedSecondaryPathOption
        {
            get => _selectedSecondaryPathOption;
            set { SetProperty(ref _selectedSecondaryPathOption, value); }
        }

        public TertiaryPathOption SelectedTertiaryPathOption
        {
            get => _selectedTertiaryPathOption;
            set { SetProperty(ref _selectedTertiaryPathOption, value); }
        }
        public string AnalysisMessage
        {
            get => _analysisMessage;
            set { SetProperty(ref _analysisMessage, value); }
        }
        public bool IsActive
        {
            get => _isActive;
            set { SetProperty(ref _isActive, value); }
        }
        /// <summary>
        /// Created on first access and cached. The constructor links it to IsBusy, so the button is
        /// disabled while a show-all is running.
        /// </summary>
        public DelegateCommand ShowAllTasksCommand => _showAllTasksCommand ?? 
            (_showAllTasksCommand = new DelegateCommand(ExecuteShowAllTaskCommand, CanExecuteShowAllTaskCommand));
        public bool ShowPredecessors
        {
            get { return _showPredecessors; }
            set { SetProperty(ref _showPredecessors, value); }
        }
        public bool ShowSuccessors
        {
            get { return _showSuccessors; }
            set { SetProperty(ref _showSuccessors, value); }
        }
        public bool ShowSummaries
        {
            get { return _showSummaries; }
            set { SetProperty(ref _showSummaries, value); }
        }
        public bool ShowWaterfall
        {
            get { return _showWaterfall; }
            set { SetProperty(ref _showWaterfall, value); }
        }
        public string ShowPathMessage
        {
            get { return showPathMessage; }
            set { SetProperty(ref showPathMessage, value); }
        }
        /// <summary>
        /// Holds one of settings.DrivingSlackToleranceValues, or 0 when the stored tolerance
        /// matched none of them.
        /// </summary>
        public double SelectedPrimaryPathDrivingSlackTolerance
        {
            get { return selectedPrimaryPathDrivingSlackTolerance; }
            set { SetProperty(ref selectedPrimaryPathDrivingSlackTolerance, value); }
        }
        /// <summary>
        /// The secondary and tertiary tolerances both draw their choices from
        /// NearPathSlackToleranceValues.
        /// </summary>
        public double SelectedSecondaryPathDrivingSlackTolerance
        {
            get { return selectedSecondaryPathDrivingSlackTolerance; }
            set { SetProperty(ref selectedSecondaryPathDrivingSlackTolerance, value); }
        }
        public double SelectedTertiaryPathDrivingSlackTolerance
        {
            get { return selectedTertiaryPathDrivingSlackTolerance; }
            set { SetProperty(ref selectedTertiaryPathDrivingSlackTolerance, value); }
        }
        #endregion

        #region Fields

        #endregion

        #region Constructor

        public DrivingPathAnalysisViewModel(IRegionManager regionManager,
            IEventAggregator eventAggregator, IDialogService dialogService, ITraceToolsSettings settings,
            IMSPHelper mspHelper, ITraceToolsController traceToolsController, ISSIExcelHelper xlHelper)
            : base(regionManager, eventAggregator, mspHelper, dialogService, settings, traceToolsController, xlHelper)
        {
            // Choosing by exact match means a stored value outside the list becomes 0. For
            // example, a stored 2 in a list containing 2 selects 2, but a stored 2.5 selects 0. No
            // PropertyChanged handler is attached yet, so that 0 is not saved back.
            SelectedPrimaryPathDrivingSlackTolerance = settings.DrivingSlackToleranceValues.Where(x=>x==settings.PathSlackToleranceValue).FirstOrDefault();
            SelectedSecondaryPathDrivingSlackTolerance = settings.NearPathSlackToleranceValues.Where(x => x == settings.SecondaryPathSettings.AdditionalSlackToleranceValue).FirstOrDefault();
            SelectedTertiaryPathDrivingSlackTolerance = settings.NearPathSlackToleranceValues.Where(x => x == settings.TertiaryPathSettings.AdditionalSlackToleranceValue).FirstOrDefault();
            // These casts assume the path option enums share underlying values with the stored
            // NearDrivingPathOption. The handler casts them back the same way.
            SelectedSecondaryPathOption = (SecondaryPathOption)settings.SecondaryPathSettings.PathOption;
            SelectedTertiaryPathOption = (TertiaryPathOption)settings.TertiaryPathSettings.PathOption;
            AnalysisMessage = "Trace Path analysis notes will appear hear once an analysis has been run.";
            Title = "Trace Options";
            // SetRadioButtons sets the button text to "Run … Analysis". The handler replaces it
            // with "Show … Path" once the user changes direction.
            SetRadioButtons();
            SetAutoNavigationVariable();
            // Re-evaluates CanExecuteShowAllTaskCommand every time IsBusy changes.
            ShowAllTasksCommand.ObservesProperty(() => IsBusy);
            // Attached last, so the assignments above do not write back into settings or the
            // registry.
            PropertyChanged += WpfDrivingPathAnalysisViewModel_PropertyChanged;
        }



        #endregion
        #region Methods


        /// <summary>
        /// Falls back to false when the registry value is absent. SaveAutoNavigationVariable must
        /// use the same key path and value name, or the saved flag would never be read back.
        /// </summary>
        private void SetAutoNavigationVariable()
        {
            DisableAutoNav = RegistryHelper.GetRegistryKeyValue(
                   "HKEY_CURRENT_USER\\SOFTWARE\\CyraVik\\CyraVik for Microsoft Project\\Default Settings\\Default Trace Tools Settings",
                    "DisableAutoNav", false);
        }

        private void SaveAutoNavigationVariable(bool val)
        {
            RegistryHelper.SaveRegistryKeyValue("HKEY_CURRENT_USER\\SOFTWARE\\CyraVik\\CyraVik for Microsoft Project\\Default Settings\\Default Trace Tools Settings",
                "DisableAutoNav", val);
        }

        private bool CanExecuteShowAllTaskCommand()
        {
            return !IsBusy;
        }

        private void ExecuteShowAllTaskCommand()
        {
            // Set before any dialog opens, which disables the command through ObservesProperty
            // until RunShowAll or the dialog callback clears it.
            IsBusy = true;
            var settings = ContainerLocator.Container.Resolve<IShowAllSettings>();
            // The dialog and the clear-group decision apply only when the active project is
            // grouped. An ungrouped project goes straight to RunShowAll with its default
            // clearGroup of true.
            if (_mspHelper.Application.ActiveProject.CurrentGroup != "No Group")
            {

                if (settings.AskToClearGroupOnShowAll)
                {
                    var p = new DialogParameters();
                    p.Add("Title", "Clear Group?");
                    p.Add("Question", "Do you want to clear the group view?");

                    // The callback clears IsBusy through RunShowAll. If the dialog closes
                    // with a result other than Yes or No, RunShowAll does not run and IsBusy is
                    // cleared directly, so ShowAllTasksCommand becomes available again.
                    ViewHelper.ShowDialogWindowCenter("MemoryYesNo", p, new Action<IDialogResult>(obj =>
                    {
                        // When "remember" is ticked, the dialog stops appearing on later runs and
                        // the Yes or No answer becomes the stored ClearGroupOnShowAll.
                        var r = obj.Parameters.GetValue<bool>("RememberChoice");
                        if (r) { settings.AskToClearGroupOnShowAll = false; }
                        if (obj.Result == ButtonResult.Yes) 
                        {
                            if (r) { settings.ClearGroupOnShowAll = true; }
                            RunShowAll(true); 
                            
                            return;
                        }
                        if (obj.Result  == ButtonResult.No)
                        {
                            if (r) { settings.ClearGroupOnShowAll = false; }
                            RunShowAll(false);
                            return;
                        }                        
                        IsBusy = false;
                    }), true);
                }
                else 
                {
                    // Uses the answer remembered from an earlier dialog.
                    RunShowAll(settings.ClearGroupOnShowAll);
                }
            }
            else 
            {
                RunShowAll();            
            }

        }

        private void RunShowAll(bool clearGroup = true)
        {
            // Wraps the ShowAll call between OptimizeStart and OptimizeEnd. IsBusy is cleared only
            // after OptimizeEnd, which also re-enables the command.
            _mspHelper.Optimizer.OptimizeStart(false);
            _mspHelper.Application.ActiveProject.ShowAll(clearGroup);
            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;
        }
        
        private Task<TraceAnalysisResult> RunTraceAnalysisAsync()
        {
            // Runs the controller's trace analysis on a thread-pool thread, so the caller can
            // await it without blocking the UI thread.
            return Task.Run(() => _traceToolsController.RunTraceAnalysis(false));
        }

        private void SetRadioButtons()
        {

            // If a stored option matches neither branch, both flags of that pair keep their
            // current values.
            if (settings.TracePathOption == PathDirection.Predecessors)
            {
                ShowPredecessors = true;
                ShowSuccessors = false;
                ShowPathMessage = "Run Driving Path Analysis";
            }

            if (settings.TracePathOption == PathDirection.Successors)
            {
                ShowPredecessors = false;
                ShowSuccessors = true;
                ShowPathMessage = "Run Driven Path Analysis";
            }

            if (settings.DisplayOption == TracePathDisplayOption.Waterfall)
            {
                ShowWaterfall = true;
                ShowSummaries = false;
            }

            if (settings.DisplayOption == TracePathDisplayOption.Summaries)
            {
                ShowWaterfall = false;
                ShowSummaries = true;
            }
        }

        private void WpfDrivingPathAnalysisViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Radio pairs stay mutually exclusive. Setting one flag to true clears its partner.
            // That raises this handler again, but the partner's branch is skipped because its
            // value is now false, so there is no loop. Setting a flag to false never changes
            // settings.
            if (e.PropertyName == "ShowPredecessors" && ShowPredecessors)
            {
                settings.TracePathOption = PathDirection.Predecessors;
                ShowPathMessage = "Show Driving Path";
                ShowSuccessors = false;
            }


            if (e.PropertyName == "ShowSuccessors" && ShowSuccessors)
            {
                settings.TracePathOption = PathDirection.Successors;
                ShowPathMessage = "Show Driven Path";
                ShowPredecessors = false;
            }

            if (e.PropertyName == "ShowWaterfall" && ShowWaterfall)
            {
                settings.DisplayOption = TracePathDisplayOption.Waterfall;
                ShowSummaries = false;
            }

            if (e.PropertyName == "ShowSummaries" && ShowSummaries)
            {
                settings.DisplayOption = TracePathDisplayOption.Summaries;
                ShowWaterfall = false;
            }

            // These checks compare raw property-name strings, so renaming a property requires
            // changing the matching string here as well.
            if (e.PropertyName == "SelectedPrimaryPathDrivingSlackTolerance")
            {
                settings.PathSlackToleranceValue = SelectedPrimaryPathDrivingSlackTolerance;
            }
            if (e.PropertyName == "SelectedSecondaryPathDrivingSlackTolerance")
            {
                settings.SecondaryPathSettings.AdditionalSlackToleranceValue = SelectedSecondaryPathDrivingSlackTolerance;
            }

            if (e.PropertyName == "SelectedTertiaryPathDrivingSlackTolerance")
            {
                settings.TertiaryPathSettings.AdditionalSlackToleranceValue = SelectedTertiaryPathDrivingSlackTolerance;
            }

            // DisableAutoNav is the only option persisted to the registry rather than to settings.
            if (e.PropertyName == "DisableAutoNav")
            {
                SaveAutoNavigationVariable(DisableAutoNav);
            }

            if (e.PropertyName == "SelectedSecondaryPathOption") 
            {
                // The enum cast mirrors the one in the constructor and relies on the same value
                // correspondence.
                settings.SecondaryPathSettings.PathOption = (NearDrivingPathOption)SelectedSecondaryPathOption;
            }

            if (e.PropertyName == "SelectedTertiaryPathOption")
            {
                settings.TertiaryPathSettings.PathOption = (NearDrivingPathOption)SelectedTertiaryPathOption;
            }
        }
        #endregion
        #region Interface Impletmentations
        /// <summary>
        /// Returning false makes Prism navigation create a new instance for each navigation request
        /// instead of reusing this one.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return false;
        }

        /// <summary>
        /// Nothing is saved or restored when navigating to or from this view.
        /// </summary>
        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
        }

        public void OnNavigatedTo(NavigationContext navigationContext)
        {
        }
        #endregion
    }
}
