/*
 * Runs a fourteen point schedule assessment on the active Microsoft Project file and presents its
 * settings, results and follow-up actions to a task pane through bindable properties and Prism
 * commands. `Initialize` must be called once a project is active: it reads the subproject state,
 * the flag fields, the duration thresholds and the critical path focus task, and then hooks
 * events. From then on, the event handlers keep the focus task and the threshold values in line
 * with the project and the user's edits. `Settings` is the same object as the runner's settings
 * and is also handed to the additional settings dialog. `PathFocusTaskUniqueID` inside it holds -1
 * whenever no valid focus task is known. `RunCommand` fills `AuditResults`, and the export, filter
 * and show-path commands then work from those results.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Tasks;
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.Extensions;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.TextServices;
using TalteRo.DependencyAnalysis;
using TalteRo.ScheduleHealth;
using TalteRo.ScheduleHealth.DCMA;
using MibeTra.ViewModels.FourteenPoint;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Task = Microsoft.Office.Interop.MSProject.Task;
using MSProject = Microsoft.Office.Interop.MSProject;
using System.Windows.Forms;

namespace MibeTra.ViewModels
{
    public partial class BRASATEC14PointAssessmentViewModel :
        MSProjectViewModelBase,
        ITaskPaneViewModel,
        IDisposable
    {
        /// <summary>
        /// Raised by `OnCloseRequested` so the hosting pane can close itself.
        /// </summary>
        public event EventHandler CloseRequested;



        #region Variable/Properties
        /// <summary>
        /// Same instance as the runner's settings: the constructor reads it from the runner, and
        /// `OnFourteenPointSettingsPassed` assigns both together, so edits made here reach the next
        /// run.
        /// </summary>
        public FourteenPointSettings Settings
        {
            get { return fourteenPointSettings; }
            set { SetProperty(ref fourteenPointSettings, value); }
        }

        /// <summary>
        /// Set true only after a run completes without an exception; `ExportResultsToExcelCommand`
        /// observes it to enable export.
        /// </summary>
        public bool FourteenPointRan
        {
            get { return fourteenPointRan; }
            set { SetProperty(ref fourteenPointRan, value); }
        }

        /// <summary>
        /// Replaced on each successful run; starts as an empty result so bindings have a non-null
        /// object before the first run.
        /// </summary>
        public FourteenPointResult AuditResults
        {
            get { return auditResults; }
            set { SetProperty(ref auditResults, value); }
        }

        /// <summary>
        /// Display copy of the critical path focus task; on failure its `Name` carries the error
        /// text shown to the user.
        /// </summary>
        public MSPSimpleTask CriticalPathTaskInfo
        {
            get { return criticalPathTaskInfo; }
            set { SetProperty(ref criticalPathTaskInfo, value); }
        }

        /// <summary>
        /// One collection instance for the whole lifetime; `PopulateExclusionFlagFields` clears and
        /// refills it, so the bound view sees the changes.
        /// </summary>
        public ObservableCollection<IMSPField> ExclusionFlagFields
        {
            get { return exclusionFlagFields; }
            set { SetProperty(ref exclusionFlagFields, value); }
        }

        /// <summary>
        /// Changing this writes its field constant into `Settings.ExclusionFlagField` via the view
        /// model's property handler; null is ignored there.
        /// </summary>
        public IMSPField SelectedExclusionFlagField 
        { 
            get { return selectedExclusionFlagField; }
            set { SetProperty(ref selectedExclusionFlagField, value); }
        }

        public bool SettingsTreeViewItemExpanded 
        { 
            get { return settingsTreeViewItemExpanded; }
            set { SetProperty(ref settingsTreeViewItemExpanded, value); }
        }

        public bool CriticalPathSettingsTreeViewItemExpanded
        {
            get { return criticalPathSettingsTreeViewItemExpanded; }
            set { SetProperty(ref criticalPathSettingsTreeViewItemExpanded, value); }
        }

        public bool CountsTreeViewItemExpanded 
        { 
            get { return countsTreeViewItemExpanded; }
            set { SetProperty(ref countsTreeViewItemExpanded, value); }
        }

        public bool IsAnalyzing 
        { 
            get { return isAnalyzing; }
            set { SetProperty(ref isAnalyzing, value); }
        }

        public bool IsExporting
        { 
            get { return isExporting; }
            set { SetProperty(ref isExporting, value); }
        }

        /// <summary>
        /// Whole days shown to the user; the property handler converts each change back to minutes
        /// in `Settings.HighBaselineDurationMinutesDefinition`.
        /// </summary>
        public int HighBaselineDurationDefinition
        { 
            get { return highBaselineDurationDefinition; }
            set { SetProperty(ref highBaselineDurationDefinition, value); }
        }

        /// <summary>
        /// Whole days shown to the user; mirrored into `Settings.HighTotalFloatMinutesDefinition`
        /// in minutes by the property handler.
        /// </summary>
        public int HighTotalFloatDefinition 
        { 
            get { return highTotalFloatDefinition; }
            set { SetProperty(ref highTotalFloatDefinition, value); }
        }

        /// <summary>
        /// True when `Settings.AdditionalAuditsSelected` has any entries; recomputed by
        /// `SetAdditionalAuditsVariable`.
        /// </summary>
        public bool AreAdditionalAuditsSelected 
        { 
            get { return areAdditionalAuditsSelected; }
            set { SetProperty(ref areAdditionalAuditsSelected, value); }
        }

        public bool IsSettingsDialogOpen 
        { 
            get { return isSettingsDialogOpen; }
            set { SetProperty(ref isSettingsDialogOpen, value); }
        }

        /// <summary>
        /// When true, `SetSubprojectsVariable` also forces unique ID mode for the focus task.
        /// </summary>
        public bool ActiveProjectHasSubprojects
        {
            get { return activeProjectHasSubprojects; }
            set { SetProperty(ref activeProjectHasSubprojects, value); }
        }

        /// <summary>
        /// False while `PathFocusTaskUniqueID` is -1 after a failed lookup in
        /// `SetCriticalPathTaskInfo`.
        /// </summary>
        public bool CriticalPathTaskIsValid 
        { 
            get { return criticalPathTaskIsValid; }
            set { SetProperty(ref criticalPathTaskIsValid, value); }
        }

        /// <summary>
        /// Holds a task ID or a unique ID depending on `TaskIdentificationMode`; a change to it
        /// triggers a new lookup of the focus task.
        /// </summary>
        public int CriticalPathTaskID
        {
            get { return criticalPathTaskID; }
            set { SetProperty(ref criticalPathTaskID, value); }
        }

        public string InactiveTasksScreenshot
        {
            get { return _inactiveTasksScreenshot; }
            set { SetProperty(ref _inactiveTasksScreenshot, value); }
        }

        /// <summary>
        /// Formatted, rounded whole-day strings built from the critical path test result after a
        /// run.
        /// </summary>
        public string CriticalPathTestTimeAdded
        {
            get { return _criticalPathTestTimeAdded; }
            set { SetProperty(ref _criticalPathTestTimeAdded, value); }
        }

        public string CriticalPathTestTimeDelta
        {
            get { return _criticalPathTestTimeDelta; }
            set { SetProperty(ref _criticalPathTestTimeDelta, value); }
        }

        /// <summary>
        /// Formatted in the project's default duration units, without rounding, from the path
        /// length index result.
        /// </summary>
        public string CpliPathLength
        {
            get { return _cpliPathLength; }
            set { SetProperty(ref _cpliPathLength, value); }
        }

        public string CpliPathFloat
        {
            get { return cpliPathFloat; }
            set { SetProperty(ref cpliPathFloat, value); }
        }
        #endregion


        #region Commands
        /// <summary>
        /// Each command is created lazily on first access and then reused, so observers attached in
        /// the constructor stay on the same instance.
        /// </summary>
        private DelegateCommand runCommand;
        public DelegateCommand RunCommand =>
            runCommand ?? (runCommand = new DelegateCommand(ExecuteRunCommand, CanExecuteRunCommand));

        private DelegateCommand exportResultsToExcelCommand;
        public DelegateCommand ExportResultsToExcelCommand =>
            exportResultsToExcelCommand ?? (exportResultsToExcelCommand = new DelegateCommand(ExecuteExportResultsToExcelCommand, CanExecuteExportResultsToExcelCommand));

        private DelegateCommand<IEnumerable<FailedItemModel>> filterForFaileTasksCommand;
        public DelegateCommand<IEnumerable<FailedItemModel>> FilterForFailedTasksCommand =>
            filterForFaileTasksCommand ?? (filterForFaileTasksCommand = new DelegateCommand<IEnumerable<FailedItemModel>>(ExecuteFilterForFailedTasksCommand, CanExecuteFilterForFailedTasksCommand));

        private DelegateCommand showCriticalPathTestPathCommand;
        public DelegateCommand ShowCriticalPathTestPathCommand =>
            showCriticalPathTestPathCommand ?? (showCriticalPathTestPathCommand = new DelegateCommand(ExecuteShowCriticalPathTestPathCommand));

        private DelegateCommand<FourteenPointAssessementOptions_e?> openAdditionalSettingsCommand;
        public DelegateCommand<FourteenPointAssessementOptions_e?> OpenAdditionalSettingsCommand =>
            openAdditionalSettingsCommand ?? (openAdditionalSettingsCommand = new DelegateCommand<FourteenPointAssessementOptions_e?>(ExecuteOpenAdditionalSettingsCommand, CanExecuteOpenAdditionalSettingsCommand));
        #endregion
        

        #region Constructor

        /// <summary>
        /// Most of the project-dependent setup is left to `Initialize`, because no project may be
        /// active yet when this runs.
        /// </summary>
        public BRASATEC14PointAssessmentViewModel(IMSPHelper mspHelper, IFourteenPointRunner fourteenPointRunner, IEventAggregator eventAggregator, ISSILogger logger, IAldeTix brasatecApp, IProgressKeeper pk) : base(mspHelper)
        {
            //Initialize
            criticalPathTaskInfo = new MSPSimpleTask();
            exclusionFlagFields = new ObservableCollection<IMSPField>();
            InactiveTasksScreenshot = FileHelper.FindImageFile("InactiveTasksScreenshot");

            this.fourteenPointRunner = fourteenPointRunner;
            this.eventAggregator = eventAggregator;
            this.logger = logger;
            this.brasatecApp = brasatecApp;
            _pk = pk;

            // The `as` cast yields null if the runner's settings are another implementation of the
            // interface.
            Settings = fourteenPointRunner.Settings as FourteenPointSettings;
            SetAdditionalAuditsVariable();


            
            CountsTreeViewItemExpanded = false;
            SettingsTreeViewItemExpanded = false;
            CriticalPathSettingsTreeViewItemExpanded = false;

            // Assigned to the field, so no change notification is raised for the initial false
            // value.
            fourteenPointRan = false;

            AuditResults = new FourteenPointResult();



            // Prism re-evaluates `CanExecute` whenever the observed property raises a change,
            // which enables export after a run and blocks running or opening settings while busy.
            ExportResultsToExcelCommand.ObservesProperty(() => FourteenPointRan);

            RunCommand.ObservesProperty(() => IsBusy);

            OpenAdditionalSettingsCommand.ObservesProperty(() => IsBusy);
        }

        #endregion

        /// <summary>
        /// Repeats the project-dependent steps of `Initialize` so that switching windows reloads
        /// subproject state, flag fields, thresholds and the focus task ID for the newly active
        /// project.
        /// </summary>
        private void AppEvents_WindowActivate(MSProject.Window activatedWindow)
        {
            SetSubprojectsVariable();
            PopulateExclusionFlagFields();
            SetHighDurationVariables();
            SetCriticalPathID();
        }

        /// <summary>
        /// The focus task only follows the selection in SelectedItem mode; in the other modes
        /// selection changes leave it alone.
        /// </summary>
        private void Application_WindowSelectionChange(MSProject.Window Window, MSProject.Selection sel, object selType)
        {
            if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.SelectedItem)
            {
                SetCriticalPathTaskInfo();
            }
        }

        private void SetAdditionalAuditsVariable()
        {
            if (Settings.AdditionalAuditsSelected.Count > 0)
            {
                AreAdditionalAuditsSelected = true;
            }
            else
            {
                AreAdditionalAuditsSelected = false;
            }
        }

        /// <summary>
        /// The incoming settings are cloned before use, so later edits in the sender do not reach
        /// the runner. A clone of another type is ignored, but the additional audits flag is still
        /// recomputed.
        /// </summary>
        private void OnFourteenPointSettingsPassed(IFourteenPointSettings obj)
        {
            if (obj != null)
            {
                if (obj.Clone() is FourteenPointSettings fourteenPointSettings)
                {
                    fourteenPointRunner.Settings = fourteenPointSettings;
                    Settings = fourteenPointSettings;
                    Settings.PropertyChanged += FourteenPointSettings_PropertyChanged;
                }
                SetAdditionalAuditsVariable();
            }
        }

        /// <summary>
        /// The handler detaches itself while it runs, because assigning an `Exclude` flag below
        /// raises `PropertyChanged` again and would re-enter this method. It reattaches at the end.
        /// Each flag is checked only when it was just turned on. For example, if ExcludeLOEs is
        /// checked while the LOE definition is undefined and the user declines to define it, the
        /// flag is set back to false.
        /// </summary>
        private void FourteenPointSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            Settings.PropertyChanged -= FourteenPointSettings_PropertyChanged;

            if (e.PropertyName == "ExcludeLOEs" && Settings.ExcludeLOEs)
            {
                Settings.ExcludeLOEs = CheckTaskType(Settings.LOETaskDefinition, DCMASpecialTaskType.LOE);
            }

            if (e.PropertyName == "ExcludePlanningPackages" && Settings.ExcludePlanningPackages)
            {
                Settings.ExcludePlanningPackages = CheckTaskType(Settings.PlannningPackageTaskDefinition, DCMASpecialTaskType.PlanningPackage);
            }

            if (e.PropertyName == "ExcludeSVTs" && Settings.ExcludeSVTs)
            {
                Settings.ExcludeSVTs = CheckTaskType(Settings.SVTTaskDefinition, DCMASpecialTaskType.SVT);
            }

            if (e.PropertyName == "ExcludeScheduleMargins" && Settings.ExcludeScheduleMargins)
            {
                Settings.ExcludeScheduleMargins = CheckTaskType(Settings.ScheduleMarginTaskDefinition, DCMASpecialTaskType.ScheduleMargin);
            }

            Settings.PropertyChanged += FourteenPointSettings_PropertyChanged;
        }

        /// <summary>
        /// A change of either the identification mode or the method means the focus task must be
        /// looked up again.
        /// </summary>
        private void CriticalPathSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "TaskIdentificationMode")
            {
                SetCriticalPathTaskInfo();
            }

            if (e.PropertyName == "CriticalPathMethod")
            {
                SetCriticalPathTaskInfo();
            }
        }

        /// <summary>
        /// Reacts to the view model's own property changes, pushing the user's edits into
        /// `Settings` in the units it stores.
        /// </summary>
        private void BRASATEC14PointAssessmentViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "SelectedExclusionFlagField" && SelectedExclusionFlagField != null)
            {
                Settings.ExclusionFlagField = SelectedExclusionFlagField.FieldConstant;
            }

            if (e.PropertyName == "HighBaselineDurationDefinition")
            {
                var project = _mspHelper.Application.ActiveProject;
                // Days entered by the user are turned into minutes; the active project is passed
                // in to the conversion, so its duration settings apply.
                var minutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(HighBaselineDurationDefinition, MSPDurationType.Days, project);
                Settings.HighBaselineDurationMinutesDefinition = minutes;
            }

            if (e.PropertyName == "HighTotalFloatDefinition")
            {
                var project = _mspHelper.Application.ActiveProject;
                var minutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(HighTotalFloatDefinition, MSPDurationType.Days, project);
                Settings.HighTotalFloatMinutesDefinition = minutes;
            }

            // Typing a new ID re-resolves the focus task, and a valid one is written back as
            // `PathFocusTaskUniqueID`.
            if (e.PropertyName == nameof(CriticalPathTaskID))
            {
                SetCriticalPathTaskInfo();
            }

        }
        #region Helpers Region

        /// <summary>
        /// Runs before `SetCriticalPathID` in `Initialize`, since forcing UID mode here decides
        /// which number that method writes to `CriticalPathTaskID`.
        /// </summary>
        private void SetSubprojectsVariable()
        {
            ActiveProjectHasSubprojects = _mspHelper.MultiProject.MSPSubProjects.Count > 0;

            if (ActiveProjectHasSubprojects)
            {
                Settings.CriticalPathSettings.TaskIdentificationMode = MSPIdentifier.UID;
            }
        }

        /// <summary>
        /// Looks up the stored unique ID, falling back to the task at index 0 when it is not found
        /// (including the -1 marker). It then fills the display task and sets `CriticalPathTaskID`
        /// as either the task's ID or its multi-project UID, according to the mode.
        /// </summary>
        private void SetCriticalPathID()
        {
            var project = _mspHelper.Application.ActiveProject;
            MSProject.Task task;


            //if the Task UID is -1, that means there is no task that fit the crit path method. Most likely currently selected.
            if(project.TaskUniqueIDExists(Settings.CriticalPathSettings.PathFocusTaskUniqueID))
            {
                task = project.Tasks.UniqueID[Settings.CriticalPathSettings.PathFocusTaskUniqueID];
            }
            else
            {
                task = project.Tasks[0];
            }

            //set critical path task guis
            CriticalPathTaskInfo = MSPSimpleTask.FromTask(task, _mspHelper.MultiProject);


            if (Settings.CriticalPathSettings.TaskIdentificationMode == MSPIdentifier.ID)
            {
                CriticalPathTaskID = task.ID;
            }
            else //Task uid
            {
                CriticalPathTaskID = _mspHelper.MultiProject.GetTaskUID(task);
            }
        }

        /// <summary>
        /// The int casts drop any fractional day, so a stored threshold of 2.9 days is shown as 2,
        /// and the handler then writes the 2-day value back into `Settings` in minutes.
        /// </summary>
        private void SetHighDurationVariables()
        {
            var project = _mspHelper.Application.ActiveProject;
            //Baseline durataion variable
            int days = (int)MSPDurationUtilities.ConvertMinutesToPrjDuration(Settings.HighBaselineDurationMinutesDefinition, MSPDurationType.Days, project);
            HighBaselineDurationDefinition = days;

            //Total float variable
            days = (int)MSPDurationUtilities.ConvertMinutesToPrjDuration(Settings.HighTotalFloatMinutesDefinition, MSPDurationType.Days, project);
            HighTotalFloatDefinition = days;
        }

        #region Task Types
        /// <summary>
        /// Returns true when the definition already exists. Otherwise the result depends on the
        /// user's answer to the prompt, and the caller stores that result in the matching `Exclude`
        /// flag.
        /// </summary>
        private bool CheckTaskType(MSPTaskTypeDefinition def, DCMASpecialTaskType taskType)
        {
            if (def.IsDefined == false)
            {
                if (AskToDefineTaskTypes(taskType) == false)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// A Yes answer opens the additional settings dialog on its task type tab and returns true
        /// once that call returns. A No answer returns false so the option is unchecked.
        /// </summary>
        private bool AskToDefineTaskTypes(DCMASpecialTaskType taskType)
        {
            if (MessageBox.Show($"You must set up the definitions of {taskType.DescriptionAttr()} to check this option. Would you like to setup task type definitions now?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
            {
                ExecuteOpenAdditionalSettingsCommand(FourteenPointAssessementOptions_e.TaskTypeDefinitions);
                return true;
            }
            return false;
        }
        #endregion

        #region Critical Path Focus Task
        /// <summary>
        /// Does nothing in MSProjectCriticalField mode, where no single focus task is used.
        /// Otherwise it resolves the task. A non-summary task becomes the focus task and its UID is
        /// stored in `Settings`. A summary task or a failed lookup stores -1, marks the task
        /// invalid and puts a mode-specific message in the displayed name.
        /// </summary>
        private void SetCriticalPathTaskInfo()
        {
            if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.MSProjectCriticalField)
            {
                return;
            }

            var task = GetCriticalPathFocusTaskInfo();

            if (task != null)
            {
                if (task.Summary == false)
                {
                    CriticalPathTaskInfo.Name = task.Name;
                    CriticalPathTaskInfo.UniqueID = _mspHelper.MultiProject.GetTaskUID(task);
                    Settings.CriticalPathSettings.PathFocusTaskUniqueID = CriticalPathTaskInfo.UniqueID;
                    //this is set here, since it depends on task ids and task uids, which in turne, we need
                    //to just ask for - such as when we get the selected one, we could be in sub project view, for example.
                    SetCriticalPathID();

                    CriticalPathTaskIsValid = true;
                }
                else //error
                {
                    CriticalPathTaskInfo.Name = "Focus Task cannot be a summary";
                    // -1 is the marker for no valid focus task; `SetCriticalPathID` treats it as a
                    // missing UID.
                    Settings.CriticalPathSettings.PathFocusTaskUniqueID = -1;
                    CriticalPathTaskIsValid = false;
                }
            }
            else //error
            {
                // Each branch writes the message matching the current method and mode; a later
                // branch would overwrite an earlier one, but the method values are distinct.
                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.ExplicitItem)
                {
                    if (Settings.CriticalPathSettings.TaskIdentificationMode == MSPIdentifier.ID)
                    {
                        CriticalPathTaskInfo.Name = "The ID entered is not valid";
                    }

                    if (Settings.CriticalPathSettings.TaskIdentificationMode == MSPIdentifier.UID)
                    {
                        CriticalPathTaskInfo.Name = "The UID entered is not valid";
                    }
                }

                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.SelectedItem)
                {
                    CriticalPathTaskInfo.Name = "The item selected is not valid.";
                }

                Settings.CriticalPathSettings.PathFocusTaskUniqueID = -1;
                CriticalPathTaskIsValid = false;
            }


        }

        /// <summary>
        /// Returns null in MSProjectCriticalField mode, or when the lookup throws, for instance
        /// when the entered number matches no task; every exception becomes null here.
        /// </summary>
        private Task GetCriticalPathFocusTaskInfo()
        {
            Task task = null;
            try
            {
                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.ExplicitItem)
                {
                    // The task is found by Unique ID in UID mode and by ID (the value boxed as
                    // object) otherwise; the two calls are kept apart on purpose.
                    if (Settings.CriticalPathSettings.TaskIdentificationMode == MSPIdentifier.UID)
                    {
                        task = _mspHelper.Application.ActiveProject.Tasks.UniqueID[CriticalPathTaskID];
                    }
                    else
                    {
                        task = _mspHelper.Application.ActiveProject.Tasks[(object)CriticalPathTaskID];
                    }
                }

                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.SelectedItem)
                {
                    // In SelectedItem mode the first task of the current selection is used; the
                    // result may be null when nothing is selected.
                    task = MSPApplicationExtension.FirstSelectedTask(_mspHelper.Application);
                }
            }

            catch (Exception)
            {

                task = null;
            }

            return task;

        }

        #endregion

        /// <summary>
        /// Custom fields are refreshed first so flag fields created or renamed since the last load
        /// are listed. The previous choice is restored by matching field constants, and the
        /// selection becomes null when the saved constant is not among the task flag fields.
        /// </summary>
        private void PopulateExclusionFlagFields()
        {
            _mspHelper.Fields.RefreshCustomFields();
            ExclusionFlagFields.Clear();
            ExclusionFlagFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, MSProject.PjFieldType.pjTask));
            SelectedExclusionFlagField = ExclusionFlagFields.Where((f) => f.FieldConstant == Settings.ExclusionFlagField).FirstOrDefault();
        }
        #endregion



        #region Run 14 Point
        /// <summary>
        /// The focus task is checked before anything else; a run is started only when it is
        /// acceptable. Busy flags and the optimizer bracket the run, and the end steps sit after
        /// the catch block, so they also run after a failed run whose exception was logged. On
        /// success, the counts section is expanded and the settings section is collapsed.
        /// </summary>
        private void ExecuteRunCommand()
        {
            if (CriticalPathTaskIsOK())
            {
                IsBusy = true;
                IsAnalyzing = true;
                _mspHelper.Optimizer.OptimizeStart(true);
                try
                {
                    // The runner receives the active project at call time, so the results belong
                    // to whichever project is active when Run is pressed.
                    AuditResults = fourteenPointRunner.Run(_mspHelper.Application.ActiveProject);
                    SetCriticalPathAuditDurationStrings();
                    FourteenPointRan = true;
                    SettingsTreeViewItemExpanded = false;
                    CountsTreeViewItemExpanded = true;
                }
                catch (Exception ex)
                {

                    logger.Log(ex.Message);
                    logger.Log(ex.StackTrace);
                    MessageBox.Show("The 14 Point Assessment Encountered an error. See the log for details.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                _mspHelper.Optimizer.OptimizeEnd();
                IsAnalyzing = false;
                IsBusy = false;
            }
            else
            {
                // When the check fails, only the explicit and selected-item methods show a
                // message; both settings sections are then expanded so the user can correct the
                // task.
                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.ExplicitItem)
                {
                    MessageBox.Show("The task identified for the critical path analysis is not valid. Please enter a valid task.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.SelectedItem)
                {
                    MessageBox.Show("The critical path test cannot be run on the currently selected task. Please select a differnt task and try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                SettingsTreeViewItemExpanded = true;
                CriticalPathSettingsTreeViewItemExpanded = true;
            }
        }

        /// <summary>
        /// Returns early when neither critical path audit is enabled. Each result block is also
        /// skipped when its result object is null, which leaves the strings from any earlier run in
        /// place.
        /// </summary>
        private void SetCriticalPathAuditDurationStrings()
        {
            if (!Settings.RunCriticalPathTest && !Settings.RunCriticalPathLengthIndex) { return; }

           
            if (Settings.RunCriticalPathTest && AuditResults.CriticalPathTest != null)
            {
                // Minutes are cast to int and formatted in days, then rounded to whole days by
                // `RoundDuration`.
                CriticalPathTestTimeAdded = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)AuditResults.CriticalPathTest.AddedMinutes, MSProject.PjFormatUnit.pjDays, _mspHelper.Application.ActiveProject);
                CriticalPathTestTimeAdded = RoundDuration(CriticalPathTestTimeAdded);

                CriticalPathTestTimeDelta = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)AuditResults.CriticalPathTest.OffsetMinutes, MSProject.PjFormatUnit.pjDays, _mspHelper.Application.ActiveProject);
                CriticalPathTestTimeDelta = RoundDuration(CriticalPathTestTimeDelta);
            }

            if (Settings.RunCriticalPathLengthIndex && AuditResults.CriticalPathLengthIndex != null)
            {
                // Path length index values use the project's default duration units rather than
                // days, and they are not rounded.
                var d = MSPDurationUtilities.GetDurationFormatUnitFromPjUnit(_mspHelper.Application.ActiveProject.DefaultDurationUnits);
                
                CpliPathLength = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)AuditResults.CriticalPathLengthIndex.PathLength, d, _mspHelper.Application.ActiveProject);


                CpliPathFloat = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)AuditResults.CriticalPathLengthIndex.PathTotalFloat, d, _mspHelper.Application.ActiveProject);
            }
        }

        /// <summary>
        /// Takes the first number-and-unit pair, rounds it to the nearest whole number and rebuilds
        /// the string. Example: "2.6 days" gives 3 and "days", which becomes "3 days" when the
        /// project puts a space before time labels and "3days" otherwise. Input with no such pair
        /// is returned unchanged. `Math.Round` uses banker's rounding by default, so 2.5 becomes 2.
        /// </summary>
        private string RoundDuration(string input)
        {
            var match = Regex.Match(input, @"([\d.]+)\s*([a-zA-Z]+)");
            if (!match.Success) return input; // fallback

            double value = double.Parse(match.Groups[1].Value);
            string unit = match.Groups[2].Value;

            int rounded = (int)Math.Round(value);
            string spacing = _mspHelper.Application.ActiveProject.SpaceBeforeTimeLabels ? " " : "";

            return $"{rounded}{spacing}{unit}";

        }

        private bool CanExecuteRunCommand()
        {
            return IsBusy == false;
        }

        /// <summary>
        /// Starts true, so MSProjectCriticalField mode always passes. In the other two modes the
        /// focus task must resolve and not be a summary, and its multi-project UID is stored again
        /// in `Settings`. Any exception, such as a unique ID that matches no task, makes the check
        /// fail.
        /// </summary>
        private bool CriticalPathTaskIsOK()
        {
            
            var isOK = true;
            try
            {
                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.ExplicitItem)
                {
                    Task t = null;

                   
                    // Looks up the task by the display copy's unique ID; after a failed lookup
                    // earlier, the display copy keeps its last good UID.
                    t = _mspHelper.Application.ActiveProject.Tasks.UniqueID[CriticalPathTaskInfo.UniqueID];
                    if (t.Summary == false)
                    {
                        Settings.CriticalPathSettings.PathFocusTaskUniqueID = _mspHelper.MultiProject.GetTaskUID(t);

                        isOK = true;
                    }
                    else
                    {
                        isOK = false;
                    }
                }

                if (Settings.CriticalPathSettings.CriticalPathMethod == CriticalPathIdentificationMethod.SelectedItem)
                {

                    var t = MSPApplicationExtension.FirstSelectedTask(_mspHelper.Application);
                    if (t != null)
                    {
                        if (t.Summary == false)
                        {
                            Settings.CriticalPathSettings.PathFocusTaskUniqueID = _mspHelper.MultiProject.GetTaskUID(t);

                            isOK = true;
                        }
                        else
                        {
                            isOK = false;
                        }
                    }
                    else
                    {
                        isOK = false;
                    }

                    
                }
            }
            catch (Exception)
            {

                isOK = false;
            }

            return isOK; 
        }

        #endregion

        #region Export Results to Excel

        /// <summary>
        /// The file name is built from the current year, month and day without zero padding. The
        /// file lives under the install directory's Exports\14 Point Assessments folder, the same
        /// folder `OpenExportsFolderCommand` opens.
        /// </summary>
        private void ExecuteExportResultsToExcelCommand()
        {
            string excelFileName = string.Format("BRASATEC 14 Point Assessment Results_{0}-{1}-{2}.xlsx", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

            var fi = new FileInfo(Path.Combine(brasatecApp.InstallDirectory, "Exports", "14 Point Assessments", excelFileName));



            // Export starts only after the folder exists and any older file of the same name has
            // been removed.
            if (CheckExcelFile(fi))
            {
                _pk.Value = 0;
                // The progress keeper is reset before `ExportToExcel` advances it, and it is
                // forced to its maximum afterwards whether or not the export succeeded.
                _pk.Max = 17;
                _pk.Message = "Exporting...";

                IsBusy = true;
                IsAnalyzing = true;
                Cursor.Current = Cursors.WaitCursor;
                var wasSuccessful = AuditResults.ExportToExcel(fi, _mspHelper.Application.ActiveProject, Settings.TaskFieldsForExcelExport, _pk, Settings.SelectedExportLayout);
                if (wasSuccessful)
                {
                    // Opens the new workbook with the program the system associates with .xlsx
                    // files.
                    Process.Start(fi.FullName);
                }
                else
                {
                    MessageBox.Show("An error occured when trying to export 14 Point Assessment Results to Excel.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                _pk.Value = _pk.Max;

                Cursor.Current = Cursors.Default;
                IsAnalyzing = false;
                IsBusy = false;
            }
        }

        /// <summary>
        /// Creates the export folder when it is missing. An existing file is deleted so the export
        /// can write a fresh one. Any failure to delete is reported as the file being open, and the
        /// method returns false to stop the export.
        /// </summary>
        private bool CheckExcelFile(FileInfo fi)
        {
            var retVal = true;

            //create directory if it doesn't exist
            if (!fi.Directory.Exists)
            {
                fi.Directory.Create();
            }

            //delete the file if it exists, tell them something is open if not deletable
            if (fi.Exists)
            {
                try
                {
                    fi.Delete();
                }
                catch (Exception)
                {
                    MessageBox.Show($"An file named {fi.Name} is open and must be closed in order to run this operation.", "BRASATEC Tools for Microsoft Project", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    retVal = false;
                }
            }

            return retVal;
        }

        private bool CanExecuteExportResultsToExcelCommand()
        {
            return FourteenPointRan;
        }
        #endregion

        #region Filter For Failed Tasks
        /// <summary>
        /// Null or empty input does nothing. Otherwise each failed item's unique ID is mapped to
        /// its task, the view is filtered to those tasks, and the first one is selected. Because
        /// the list is known to be non-empty, `FirstOrDefault` returns a real task here.
        /// </summary>
        private void ExecuteFilterForFailedTasksCommand(IEnumerable<FailedItemModel> parameter)
        {
            if (parameter != null && parameter.Any())
            {
                var selectedTasks = parameter.Select(ftm => ftm.UniqueID).ToList().Select(GetTaskByUniqueID).ToList();

                MSPViewUtilities.FilterForTaskList(selectedTasks, true, _mspHelper.MultiProject);

                var firstTask = selectedTasks.FirstOrDefault();
                firstTask.Select(_mspHelper.MultiProject);
            }

        }


        /// <summary>
        /// Looks up tasks by unique ID in the active project's task collection.
        /// </summary>
        private MSProject.Task GetTaskByUniqueID(int uid)
        {
            return _mspHelper.Application.ActiveProject.Tasks.UniqueID[uid];
        }

        private bool CanExecuteFilterForFailedTasksCommand(IEnumerable<FailedItemModel> parameter)
        {
            return true;
        }
        #endregion

        #region Show the critcal path test path
        /// <summary>
        /// When the critical path test recorded a path, that path is shown. Otherwise the view
        /// falls back to Project's own Critical field: it autofilters to tasks marked Yes, sets
        /// view options, and sorts by Finish, Start and Id ascending without renumbering. It then
        /// moves the selection to the end and selects that row, all inside an optimizer bracket.
        /// </summary>
        private void ExecuteShowCriticalPathTestPathCommand()
        {
            if (auditResults.CriticalPathTest?.Path != null)
            {
                AuditResults.CriticalPathTest.Path.ShowPath();
            }
            else
            {
                _mspHelper.Optimizer.OptimizeStart(false);
                _mspHelper.Application.SetAutoFilter("Critical", MSProject.PjAutoFilterType.pjAutoFilterCustom, "Equals", "Yes");

                _mspHelper.Application.OptionsViewEx(Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, false, false);
                _mspHelper.Application.Sort("Finish", true, "Start", true, "Id", true, false);

                _mspHelper.Application.SelectEnd(false);
                _mspHelper.Application.SelectRow();
                _mspHelper.Optimizer.OptimizeEnd();
            }
        }
        #endregion

        #region open additional audits dialog

        /// <summary>
        /// The dialog receives the same `Settings` instance, so edits made in it are live without
        /// copying back. `IsSettingsDialogOpen` is true only while the show call is in progress. A
        /// null tab parameter is passed through as is.
        /// </summary>
        private void ExecuteOpenAdditionalSettingsCommand(FourteenPointAssessementOptions_e? activeTab)
        {
            var parameters = new DialogParameters();
            parameters.Add("Settings", Settings);
            parameters.Add("ActiveTab", activeTab);
            IsSettingsDialogOpen = true;
            ViewHelper.ShowDialogWindowCenter("BRASATEC14PointAdditionalSettings", parameters);
            IsSettingsDialogOpen = false;
        }

        private bool CanExecuteOpenAdditionalSettingsCommand(FourteenPointAssessementOptions_e? parameter)
        {
            return IsBusy == false;
        }
        #endregion

        #region Launch critical path help website

        private DelegateCommand launchCriticalPathTestWebpage;
        public DelegateCommand LaunchCriticalPathTestWebpageCommand =>
            launchCriticalPathTestWebpage ?? (launchCriticalPathTestWebpage = new DelegateCommand(ExecuteLaunchCriticalPathTestWebpageCommand));

        /// <summary>
        /// Opens a help page on the critical path test through the system's default handler for web
        /// addresses.
        /// </summary>
        private void ExecuteLaunchCriticalPathTestWebpageCommand()
        {
            Process.Start("https://help.example/helpandsuport/analysishelp/critical_path_test__dcma_point_12____critical_path_test__assessment_.htm");
        }
        #endregion

        #region Launch CPLI webpage

        private DelegateCommand launchCPLIWebpage;
        public DelegateCommand LaunchCPLIWebpageCommand =>
            launchCPLIWebpage ?? (launchCPLIWebpage = new DelegateCommand(ExecuteLaunchCPLIWebpageCommand));

        /// <summary>
        /// Opens a help page on the critical path length index through the default web handler.
        /// </summary>
        private void ExecuteLaunchCPLIWebpageCommand()
        {
            Process.Start("https://help.example/helpandsuport/analysishelp/critical_path_length_index__dcma_point_13____cpli__assessment_.htm");
        }
        #endregion

        #region Open Exports Folder

        private DelegateCommand openExportsFolderCommand;
        public DelegateCommand OpenExportsFolderCommand =>
            openExportsFolderCommand ?? (openExportsFolderCommand = new DelegateCommand(ExecuteOpenExportsFolderCommand));

        /// <summary>
        /// Creates the exports folder if needed so that opening it always finds a directory, then
        /// shows it in the system file browser.
        /// </summary>
        private void ExecuteOpenExportsFolderCommand()
        {
            var di = new DirectoryInfo(Path.Combine(brasatecApp.InstallDirectory, "Exports", "14 Point Assessments"));

            if (!di.Exists)
            {
                di.Create();
            }

            Process.Start(di.FullName);
        }

        #endregion




        #region Helpers
        private void OnCloseRequested()
        {
            CloseRequested?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Order matters here: subproject detection can switch the mode to UID before
        /// `SetCriticalPathID` reads it. `SetCriticalPathTaskInfo` then validates the task against
        /// the current method. Events are hooked last, so these setup writes are made before the
        /// handlers are attached.
        /// </summary>
        public void Initialize()
        {
            //this is done here since it depends on the project being active
            SetSubprojectsVariable();
            PopulateExclusionFlagFields();
            SetHighDurationVariables();
            SetCriticalPathID();
            SetCriticalPathTaskInfo();


            HookupEvents();
        }

        /// <summary>
        /// Disposing only unhooks the events hooked in `Initialize`.
        /// </summary>
        public void Dispose()
        {
            UnHookEvents();
        }
        #endregion
    }
}
