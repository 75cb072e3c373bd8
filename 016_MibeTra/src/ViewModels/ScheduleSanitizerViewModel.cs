/*
 * Drives a Prism dialog that sanitizes the active Microsoft Project schedule, using settings
 * loaded from a JSON file picked from a list. Tab selections and options bound from the view
 * arrive as property changes. A single PropertyChanged handler turns them into updates of the
 * shared ScheduleSanitizer.SanitizerSettings object and into event-aggregator messages for other
 * subscribers. Loading a settings file replaces that object, then re-syncs the
 * delete-resource-sheet and task-scope options from it. The sanitize command asks for
 * confirmation, runs the sanitizer with add-in events off and IsBusy set, reports the outcome, and
 * can export changed tasks to a workbook; the other commands save, import or browse settings
 * files.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Events;
using CyraVik.Common.Forms.Utilities;
using TalteRo.Sanitization;
using Microsoft.Office.Interop.MSProject;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Forms;
using CyraVik.Common.Settings;
using CyraVik.Common.Forms.ViewModels;

namespace MibeTra.ViewModels
{
    public class ScheduleSanitizerViewModel : MSProjectViewModelBase, IDialogAware
    {
        public event Action<IDialogResult> RequestClose;

        #region * Fields
        /// <summary>
        /// Every notification to other parts of the add-in goes through this aggregator: field data
        /// type, field-owning object, project item type, delete-sheet option, settings reload, and
        /// the events on/off and after-sanitization signals.
        /// </summary>
        private IEventAggregator _eventAggregator;
        private ISSIExcelHelper _xlHelper;
        private SanitizerFieldSelectorViewModel _selectorVM;
        private SanitizerProjectItemsSelector _projectItemsVM;
        /// <summary>
        /// The selected tabs are bound from the view, and only their Header text is read. Mapping
        /// that text to an enum value is done by string comparison in the tab-changed methods
        /// below.
        /// </summary>
        private TabItem _selectedTaskFieldTab;
        private TabItem _selectedResourceFieldTab;
        private TabItem _selectedAssignmentFieldTab;
        private TabItem _selectedProjectItemTab;
        /// <summary>
        /// The header of the top tab decides whether the task or the resource field tab is
        /// consulted. It also decides whether pjTask or pjResource is published.
        /// </summary>
        private TabItem _selectedTopTab;
        private IScheduleSanitizer _scheduleSanitizer;
        private ObservableCollection<string> _sanitizerSettingFiles;
        private string _selectedSettingsFile;
        /// <summary>
        /// Together with _sanitizeAllTasks this forms a pair that the PropertyChanged handler keeps
        /// mutually exclusive whenever either one becomes true.
        /// </summary>
        private bool _sanitizeSelectedTasks;
        private bool _sanitizeAllTasks;
        private string _deleteResourcesMessage;
        private bool deleteResourceSheet;
        #endregion

        #region * Properties


        public SanitizerFieldSelectorViewModel SelectorVM
        {
            get { return _selectorVM; }
            set
            {
                SetProperty(ref _selectorVM, value);
            }
        }

        public SanitizerProjectItemsSelector ProjectItemsVM
        {
            get { return _projectItemsVM; }
            set
            {
                SetProperty(ref _projectItemsVM, value);
            }
        }

        public TabItem SelectedTaskFieldTab
        {
            get { return _selectedTaskFieldTab; }
            set
            {
                SetProperty(ref _selectedTaskFieldTab, value);
            }
        }
        public TabItem SelectedResourceFieldTab
        {
            get { return _selectedResourceFieldTab; }
            set
            {
                SetProperty(ref _selectedResourceFieldTab, value);
            }
        }
        public TabItem SelectedAssignmentFieldTab
        {
            get { return _selectedAssignmentFieldTab; }
            set
            {
                SetProperty(ref _selectedAssignmentFieldTab, value);
            }
        }
        public TabItem SelectedProjectItemTab
        {
            get { return _selectedProjectItemTab; }
            set
            {
                SetProperty(ref _selectedProjectItemTab, value);
            }
        }
        /// <summary>
        /// Changing this raises SelectedTopTabChanged, which republishes both the field data type
        /// and the field-owning object type.
        /// </summary>
        public TabItem SelectedTopTab
        {
            get { return _selectedTopTab; }
            set
            {
                SetProperty(ref _selectedTopTab, value);
            }
        }

        public IScheduleSanitizer ScheduleSanitizer
        {
            get { return _scheduleSanitizer; }
            set
            {
                SetProperty(ref _scheduleSanitizer, value);
            }
        }

        public ObservableCollection<string> SanitizerSettingFiles
        {
            get { return _sanitizerSettingFiles; }
            set
            {
                SetProperty(ref _sanitizerSettingFiles, value);
            }
        }

        /// <summary>
        /// Holds a settings file name without its .json extension. Once the constructor has
        /// finished, each change loads that file into ScheduleSanitizer.SanitizerSettings through
        /// ChangeSanitizerSettings.
        /// </summary>
        public string SelectedSettingsFile
        {
            get { return _selectedSettingsFile; }
            set
            {
                SetProperty(ref _selectedSettingsFile, value);
            }
        }

        public bool SanitizeSelectedTasks
        {
            get { return _sanitizeSelectedTasks; }
            set
            {
                SetProperty(ref _sanitizeSelectedTasks, value);
            }
        }
        public bool SanitizeAllTasks
        {
            get { return _sanitizeAllTasks; }
            set
            {
                SetProperty(ref _sanitizeAllTasks, value);
            }
        }

        /// <summary>
        /// Label text for the delete option. The handler rewrites it whenever one of the two
        /// task-scope flags is set to true.
        /// </summary>
        public string DeleteResourcesMessage
        {
            get { return _deleteResourcesMessage; }
            set
            {
                SetProperty(ref _deleteResourcesMessage, value);
            }
        }

        /// <summary>
        /// Mirrors SanitizerSettings.DeleteResourceSheet. The handler writes each change back into
        /// the current settings object and publishes it.
        /// </summary>
        public bool DeleteResourceSheet
        {
            get { return deleteResourceSheet; }
            set
            {
                SetProperty(ref deleteResourceSheet, value);
            }
        }
        #endregion

        /// <summary>
        /// Dependencies are stored first because GetSettingFiles and the selection logic below read
        /// ScheduleSanitizer.SanitizerSettings. That object must already be populated when it is
        /// injected.
        /// </summary>
        public ScheduleSanitizerViewModel(IEventAggregator eventAggregator, IMSPHelper mspHelper, IScheduleSanitizer scheduleSanitizer, SanitizerFieldSelectorViewModel selectorVM, SanitizerProjectItemsSelector projectItemsVM, ISSIExcelHelper xlHelper) : base(mspHelper)
        {
            _sanitizerSettingFiles = new ObservableCollection<string>();
            Title = "BRASATEC Schedule Sanitizer";
            _eventAggregator = eventAggregator;
            ScheduleSanitizer = scheduleSanitizer;
            SelectorVM = selectorVM;
            ProjectItemsVM = projectItemsVM;
            _xlHelper = xlHelper;

            // Fills SanitizerSettingFiles before the selection is made, so that the name lookups
            // below have entries to match against.
            GetSettingFiles();
            // Selects the list entry that equals the name of the settings already in the
            // sanitizer, or the "None" entry when that name is blank. If no entry matches,
            // FirstOrDefault leaves the selection null.
            if (!string.IsNullOrWhiteSpace(ScheduleSanitizer.SanitizerSettings.Name))
            {
                SelectedSettingsFile = SanitizerSettingFiles.Where(f => f == ScheduleSanitizer.SanitizerSettings.Name).FirstOrDefault();
            }
            else
            {
                SelectedSettingsFile = SanitizerSettingFiles.Where(f => f == "None").FirstOrDefault();
            }
            // These assignments run before the PropertyChanged handler is attached. So the
            // settings in the sanitizer are not reloaded from disk here, and the mutual-exclusion
            // and publish logic does not run.
            SetVMSanitizationOption();
            DeleteResourceSheet = ScheduleSanitizer.SanitizerSettings.DeleteResourceSheet;

            //Observer Pattern
            SanitizeScheduleCommand.ObservesProperty(() => IsBusy);
            // DelegateCommand re-evaluates CanExecute whenever IsBusy changes, which disables
            // these commands during a sanitization run. SaveExistingSettingsFileCommand is not
            // registered here, and its CanExecute always returns true.
            SaveNewSettingsFileCommand.ObservesProperty(() => IsBusy);
            ImportSettingsCommand.ObservesProperty(() => IsBusy);
            OpenSettingsFolderCommand.ObservesProperty(() => IsBusy);

            // Subscribing last means that only changes made after construction reach the dispatch
            // logic below.
            PropertyChanged += ScheduleSanitizerViewModel_PropertyChanged;
        }



        /// <summary>
        /// Dispatches on the changed property name. Several assignments made inside this handler
        /// raise the event again and re-enter it. Example: setting SanitizeSelectedTasks to true
        /// sets SanitizeAllTasks to false. That nested call matches neither branch, because the
        /// flag it carries is false, so the recursion stops there.
        /// </summary>
        private void ScheduleSanitizerViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "SelectedTaskFieldTab")
            {
                //Call SelectedFieldTabChanged method, which knows about TopTab and fires events accordingly
                SelectedFieldTabChanged();
            }
            if (e.PropertyName == "SelectedResourceFieldTab")
            {
                //Call SelectedFieldTabChanged method, which knows about TopTab and fires events accordingly
                SelectedFieldTabChanged();
            }
            if (e.PropertyName == "SelectedAssignmentFieldTab")
            {
                //Call SelectedFieldTabChanged method, which knows about TopTab and fires events accordingly
                SelectedFieldTabChanged();
            }
            if (e.PropertyName == "SelectedProjectItemTab")
            {
                SelectedProjectItemTabChanged();
            }
            if (e.PropertyName == "SelectedTopTab")
            {
                SelectedTopTabChanged();
            }
            if (e.PropertyName == "SelectedSettingsFile")
            {
                ChangeSanitizerSettings();
            }
            if (e.PropertyName == "DeleteResourceSheet")
            {
                // Writes into whichever settings object is current. After ChangeSanitizerSettings
                // swaps the object, this keeps the new one in step.
                ScheduleSanitizer.SanitizerSettings.DeleteResourceSheet = this.DeleteResourceSheet;
                _eventAggregator.GetEvent<PassDeleteResourceSheetOption>().Publish(this.DeleteResourceSheet);
            }
            // Both task-scope branches act only on a transition to true, so clearing a flag never
            // changes the stored SanitizationOption.
            if (e.PropertyName == "SanitizeSelectedTasks" && this.SanitizeSelectedTasks)
            {
                this.SanitizeAllTasks = false;
                this.DeleteResourcesMessage = "Delete resource assignments (selected tasks)";
                ScheduleSanitizer.SanitizerSettings.SanitizationOption = OperationOption.SelectedTasks;
            }
            if (e.PropertyName == "SanitizeAllTasks" && this.SanitizeAllTasks)
            {
                this.SanitizeSelectedTasks = false;
                this.DeleteResourcesMessage = "Delete all resources";
                ScheduleSanitizer.SanitizerSettings.SanitizationOption = OperationOption.AllTasks;
            }
        }

        /// <summary>
        /// Rebuilds the list from the settings files on disk, with extensions removed, for example
        /// "Default.json" becomes "Default". Assigning a new collection through the property
        /// notifies the view; adding to the existing one would not be needed.
        /// </summary>
        private void GetSettingFiles()
        {
            var settingFiles = SanitizerSettings.GetSettingFiles();
            settingFiles = settingFiles.Select(f => Path.GetFileNameWithoutExtension(f)).ToList();
            SanitizerSettingFiles = new ObservableCollection<string>(settingFiles);
        }

        /// <summary>
        /// Turns the selected name back into a path by appending ".json". For example, "Default"
        /// becomes &lt;settings directory&gt;\Default.json. That file is loaded as the sanitizer's
        /// new settings object.
        /// </summary>
        private void ChangeSanitizerSettings()
        {
            var directory = SanitizerSettings.GetSanitizerSettingsDirectory();
            directory = Path.Combine(directory, SelectedSettingsFile + ".json");
            ScheduleSanitizer.SanitizerSettings = SanitizerSettings.GetSanitizerSettings(directory);
            // The sync steps run after the swap so that the handler's write-backs land in the
            // newly loaded settings. UpdateSanitizerSettings is published last, once the
            // view-model state already matches the new file.
            DeleteResourceSheet = ScheduleSanitizer.SanitizerSettings.DeleteResourceSheet;
            SetVMSanitizationOption();
            _eventAggregator.GetEvent<UpdateSanitizerSettings>().Publish();
        }

        /// <summary>
        /// Sets the flags so that the handler records the scope and the delete-label text. If
        /// SanitizationOption is neither AllTasks nor SelectedTasks, both flags keep their current
        /// values.
        /// </summary>
        private void SetVMSanitizationOption()
        {
            if (ScheduleSanitizer.SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                SanitizeAllTasks = true;
                SanitizeSelectedTasks = false;
            }
            if (ScheduleSanitizer.SanitizerSettings.SanitizationOption == OperationOption.SelectedTasks)
            {
                SanitizeAllTasks = false;
                SanitizeSelectedTasks = true;
            }
        }

        /// <summary>
        /// Picks the task field tab by default. A top-tab header containing "Resource" switches to
        /// the resource field tab. If the header contains both words, the resource check runs
        /// second and wins. Changes to the assignment field tab also arrive here, but only the task
        /// or resource tab is ever read.
        /// </summary>
        private void SelectedFieldTabChanged()
        {
            TabItem tab = null;
            tab = this.SelectedTaskFieldTab;
            if (this.SelectedTopTab != null)
            {
                if (this.SelectedTopTab.Header.ToString().Contains("Task"))
                {
                    tab = this.SelectedTaskFieldTab;
                }
                if (this.SelectedTopTab.Header.ToString().Contains("Resource"))
                {
                    tab = this.SelectedResourceFieldTab;
                }
            }
            // Exact header text selects the data type. A null tab, or a header that matches none
            // of the labels, publishes Text.
            MSPFieldDataType dataType = MSPFieldDataType.Text;
            if (tab != null)
            {
                if (tab.Header.ToString() == "Text")
                    dataType = MSPFieldDataType.Text;
                if (tab.Header.ToString() == "Number")
                    dataType = MSPFieldDataType.Number;
                if (tab.Header.ToString() == "Flag")
                    dataType = MSPFieldDataType.Flag;
                if (tab.Header.ToString() == "Outline Code")
                    dataType = MSPFieldDataType.OutlineCode;
                if (tab.Header.ToString() == "Start")
                    dataType = MSPFieldDataType.Start;
                if (tab.Header.ToString() == "Finish")
                    dataType = MSPFieldDataType.Finish;
                if (tab.Header.ToString() == "Baseline Start")
                    dataType = MSPFieldDataType.BaselineStart;
                if (tab.Header.ToString() == "Baseline Finish")
                    dataType = MSPFieldDataType.BaselineFinish;
                if (tab.Header.ToString() == "Duration")
                    dataType = MSPFieldDataType.Duration;
                if (tab.Header.ToString() == "Date")
                    dataType = MSPFieldDataType.Date;
                if (tab.Header.ToString() == "Cost")
                    dataType = MSPFieldDataType.Cost;
                if (tab.Header.ToString() == "Misc")
                    dataType = MSPFieldDataType.Misc;
            }

            _eventAggregator.GetEvent<PassSanitizationMSPFieldType>().Publish(dataType);
        }
        /// <summary>
        /// Maps the project-item tab header to an item type, with View as the default for unmatched
        /// text. While no tab is selected, nothing is published.
        /// </summary>
        private void SelectedProjectItemTabChanged()
        {
            if (SelectedProjectItemTab != null)
            {
                var projectItemType = Models.SanitizerProjectItemType.View;
                if (SelectedProjectItemTab.Header.ToString() == "Views")
                    projectItemType = Models.SanitizerProjectItemType.View;
                if (SelectedProjectItemTab.Header.ToString() == "Task Tables")
                    projectItemType = Models.SanitizerProjectItemType.TaskTable;
                if (SelectedProjectItemTab.Header.ToString() == "Resource Tables")
                    projectItemType = Models.SanitizerProjectItemType.ResourceTable;
                if (SelectedProjectItemTab.Header.ToString() == "Task Filters")
                    projectItemType = Models.SanitizerProjectItemType.TaskFilter;
                if (SelectedProjectItemTab.Header.ToString() == "Resource Filters")
                    projectItemType = Models.SanitizerProjectItemType.ResourceFilter;
                if (SelectedProjectItemTab.Header.ToString() == "Task Groups")
                    projectItemType = Models.SanitizerProjectItemType.TaskGroup;
                if (SelectedProjectItemTab.Header.ToString() == "Resource Groups")
                    projectItemType = Models.SanitizerProjectItemType.ResourceGroup;
                if (SelectedProjectItemTab.Header.ToString() == "Macros")
                    projectItemType = Models.SanitizerProjectItemType.Macro;
                if (SelectedProjectItemTab.Header.ToString() == "Summary Properties")
                    projectItemType = Models.SanitizerProjectItemType.SummaryProperty;
                if (SelectedProjectItemTab.Header.ToString() == "Custom Properties")
                    projectItemType = Models.SanitizerProjectItemType.CustomProperty;

                _eventAggregator.GetEvent<PassSelectedProjectItemTab>().Publish(projectItemType);
            }
        }

        /// <summary>
        /// Republishes the field data type first, because the field tab that counts depends on the
        /// top tab. If the header contains neither "Task" nor "Resource", no field-owning object is
        /// published. If it contains both, pjTask is published and then pjResource.
        /// </summary>
        private void SelectedTopTabChanged()
        {
            if (SelectedTopTab != null)
            {
                SelectedFieldTabChanged();
                if (SelectedTopTab.Header.ToString().Contains("Task"))
                    _eventAggregator.GetEvent<PassSanitizationMSPFieldHavingObject>().Publish(PjFieldType.pjTask);
                if (SelectedTopTab.Header.ToString().Contains("Resource"))
                    _eventAggregator.GetEvent<PassSanitizationMSPFieldHavingObject>().Publish(PjFieldType.pjResource);
            }
        }

        #region * Commands
        private DelegateCommand _sanitizeScheduleCommand;
        /// <summary>
        /// The command is created lazily on first access. The constructor's ObservesProperty calls
        /// are therefore the point where it is built.
        /// </summary>
        public DelegateCommand SanitizeScheduleCommand
        {
            get
            {
                return _sanitizeScheduleCommand ?? (_sanitizeScheduleCommand = new DelegateCommand(ExecuteSanitizeScheduleCommand, CanExecuteSanitizeScheduleCommand));
            }
        }

        /// <summary>
        /// Nothing happens unless the user answers Yes. The longer warning is shown when the
        /// settings delete resource assignments or the resource sheet, since either can shift task
        /// dates or durations.
        /// </summary>
        void ExecuteSanitizeScheduleCommand()
        {
            System.Windows.Forms.DialogResult newResult;
            if (ScheduleSanitizer.SanitizerSettings.DeleteResourceAssignments || ScheduleSanitizer.SanitizerSettings.DeleteResourceSheet)
                newResult = System.Windows.Forms.MessageBox.Show("You are about to sanitize your active project file. It's highly recommended that you save your file before doing this. Are you absolutely sure you want to continue?" + System.Environment.NewLine + System.Environment.NewLine + "IMPORTANT NOTE – Deleting resource assignments or resources from the resource sheet can potentially change start/finish dates and/or duration values on tasks in the schedule. When running, the BRASATEC Schedule Sanitizer performs many functions to ensure tasks remain consistent with their pre-sanitized dates and duration to the best extent possible, however in some schedules it is not possible to remove resources from tasks and keep them consistent with their original values. Following general scheduling and Microsoft Project best practices and conducting regular schedule quality control checks is the best way to avoid any unwanted changes to tasks post-sanitization. We recommend The Planning and Scheduling Excellence Guide (PASEG) and The GAO Schedule Assessment Guide as good reference points for scheduling best practices.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);
            else
                newResult = System.Windows.Forms.MessageBox.Show("You are about to sanitize your active project file. It's highly recommended that you save your file before doing this. Are you absolutely sure you want to continue?", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);
            if (newResult == System.Windows.Forms.DialogResult.Yes)
            {
                // Setting IsBusy disables the commands that observe it while the run is in
                // progress.
                IsBusy = true;
                try
                {
                // Add-in event handlers are switched off for the run and back on afterwards.
                // If the run throws before IsBusy is cleared, the finally block restores IsBusy,
                // the optimizer and events.
                _eventAggregator.GetEvent<TurnEventsOff>().Publish();
                _mspHelper.Optimizer.OptimizeStart(true);

                // The result carries Result, Message and ChangedTasks; only ChangedTasks is used,
                // and only for the optional spreadsheet export on Warning.
                var result = _scheduleSanitizer.SanitizeSchedule();

                // Optimization and add-in events are restored before AfterSanitization is
                // published, so its subscribers run with events back on.
                _mspHelper.Optimizer.OptimizeEnd();
                _eventAggregator.GetEvent<TurnEventsOn>().Publish();
                _eventAggregator.GetEvent<AfterSanitization>().Publish();

                // Clearing IsBusy here tells the finally block that cleanup is already done. After
                // this point, an exception from a message box or the workbook export skips the
                // finally branch.
                IsBusy = false;

                switch (result.Result)
                {
                    case SanitizationResult.Success:
                        System.Windows.Forms.MessageBox.Show(result.Message, "BRASATEC Tools for Microsoft Project", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                        break;

                    case SanitizationResult.Warning:
                        // When tasks changed the message is shown as a Yes/No question; Yes exports
                        // the changed tasks to a workbook.
                        newResult = System.Windows.Forms.MessageBox.Show(result.Message, "BRASATEC Tools for Microsoft Project", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);
                        if (newResult == System.Windows.Forms.DialogResult.Yes)
                        {
                            // The workbook is named from the current local time as
                            // year_month_day_hour_minute, with no zero padding. Two exports within
                            // the same minute target the same file.
                            var anotherFileName = string.Format("{0}_{1}_{2}_{3}_{4}",
                                                       DateTime.Now.Year,
                                                       DateTime.Now.Month,
                                                       DateTime.Now.Day,
                                                       DateTime.Now.Hour,
                                                       DateTime.Now.Minute);

                            // The workbook is written to the user's Desktop folder.
                            var anotherFile = new FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), anotherFileName + " Changes After Sanitization.xlsx"));
                            
                            using (var package = new OfficeOpenXml.ExcelPackage(anotherFile))
                            {
                                _xlHelper.CreateExcelSheetFromList(result.ChangedTasks, package, "Changed Tasks");
                                package.Save();
                            }
                            // The saved workbook is opened through the shell, which uses whatever
                            // program is associated with .xlsx files.
                            System.Diagnostics.Process.Start(anotherFile.FullName);
                        }
                        break;

                    case SanitizationResult.Failure:
                        System.Windows.Forms.MessageBox.Show(result.Message, "BRASATEC Tools for Microsoft Project", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop);
                        break;
                }
                }
                finally
                {
                    // Reached with IsBusy still true only when the run threw before IsBusy was
                    // cleared. In that case the optimizer, the events and the busy flag are
                    // restored here.
                    if (IsBusy)
                    {
                        _mspHelper.Optimizer.OptimizeEnd();
                        _eventAggregator.GetEvent<TurnEventsOn>().Publish();
                        IsBusy = false;
                    }
                }
            }
        }
        private bool CanExecuteSanitizeScheduleCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _saveExistingSettingsFileCommand;
        public DelegateCommand SaveExistingSettingsFileCommand
        {
            get
            {
                return _saveExistingSettingsFileCommand ?? (_saveExistingSettingsFileCommand = new DelegateCommand(ExecuteSaveExistingSettingsFileCommand, CanExecuteSaveExistingSettingsFileCommand));
            }
        }

        /// <summary>
        /// The "None" entry is never saved in place; it is routed to the save-as flow, which asks
        /// for a name.
        /// </summary>
        void ExecuteSaveExistingSettingsFileCommand()
        {
            if (SelectedSettingsFile == "None")
            {
                ExecuteSaveNewSettingsFileCommand();
            }
            else
            {
                // Saves the current settings object under its existing name, so any edits made
                // since loading are kept.
                ScheduleSanitizer.SanitizerSettings.Save();
                System.Windows.Forms.MessageBox.Show("The \"" + ScheduleSanitizer.SanitizerSettings.Name + "\" configuration have been saved.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
        }
        private bool CanExecuteSaveExistingSettingsFileCommand()
        {
            return true;
        }

        private DelegateCommand _saveNewSettingsFileCommand;
        public DelegateCommand SaveNewSettingsFileCommand
        {
            get
            {
                return _saveNewSettingsFileCommand ?? (_saveNewSettingsFileCommand = new DelegateCommand(ExecuteSaveNewSettingsFileCommand, CanExecuteSaveNewSettingsFileCommand));
            }
        }

        /// <summary>
        /// Pre-fills the prompt with the current name, unless that name is "None". The input box
        /// receives the characters that Path.GetInvalidFileNameChars returns.
        /// </summary>
        void ExecuteSaveNewSettingsFileCommand()
        {
            var defaultValue = string.Empty;
            if (SelectedSettingsFile != "None")
                defaultValue = SelectedSettingsFile;
            var input = SSIInputBox.Show("Save Sanitizer Settings", "Please enter a name for your sanitizer settings. To overwrite existing settings, use the same name.", defaultValue, Path.GetInvalidFileNameChars());
            if (input.OK)
            {
                // Name is set before SaveAs, so the in-memory object carries the same name as the
                // file written.
                ScheduleSanitizer.SanitizerSettings.Name = input.UserInput;
                ScheduleSanitizer.SanitizerSettings.SaveAs(input.UserInput);
                // The list is refreshed before the selection is set, so the new name can be found
                // in it. Selecting it then triggers ChangeSanitizerSettings, which reloads the
                // just-saved file and publishes UpdateSanitizerSettings.
                GetSettingFiles();
                System.Windows.Forms.MessageBox.Show("Settings have been saved.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                SelectedSettingsFile = SanitizerSettingFiles.Where(s => s == input.UserInput).FirstOrDefault();
            }
        }
        private bool CanExecuteSaveNewSettingsFileCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _importSettingsCommand;
        public DelegateCommand ImportSettingsCommand
        {
            get
            {
                return _importSettingsCommand ?? (_importSettingsCommand = new DelegateCommand(ExecuteImportSettingsCommand, CanExecuteImportSettingsCommand));
            }
        }

        void ExecuteImportSettingsCommand()
        {
            // Item1 reports whether the import succeeded, and Item2 carries the path of the
            // imported file.
            var result = SanitizerSettings.ImportSanitizerSettings();
            if (result.Item1)
            {
                GetSettingFiles();
                // Strips the extension so the name matches the list entries. Selecting the name
                // loads it through ChangeSanitizerSettings.
                var fileName = Path.GetFileNameWithoutExtension(result.Item2);
                SelectedSettingsFile = SanitizerSettingFiles.Where(f => f == fileName).FirstOrDefault();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("The file you selected was not a valid settings file. Please try again.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
        private bool CanExecuteImportSettingsCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _openSettingsFolderCommand;
        public DelegateCommand OpenSettingsFolderCommand
        {
            get
            {
                return _openSettingsFolderCommand ?? (_openSettingsFolderCommand = new DelegateCommand(ExecuteOpenSettingsFolderCommand, CanExecuteOpenSettingsFolderCommand));
            }
        }

        void ExecuteOpenSettingsFolderCommand()
        {
            // Passing a directory path to Process.Start opens the settings folder in the shell's
            // file browser.
            System.Diagnostics.Process.Start(SanitizerSettings.GetSanitizerSettingsDirectory());
        }
        private bool CanExecuteOpenSettingsFolderCommand()
        {
            return !IsBusy;
        }
        #endregion
        public bool CanCloseDialog()
        {
            return true;
        }

        /// <summary>
        /// Disposes both injected selector view models when the dialog closes, so this instance
        /// should not be reused after that.
        /// </summary>
        public void OnDialogClosed()
        {
            SelectorVM.Dispose();
            ProjectItemsVM.Dispose();
        }

        /// <summary>
        /// Custom fields are refreshed from the open project when the dialog opens, before the user
        /// picks fields to sanitize.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
        }
    }
}
