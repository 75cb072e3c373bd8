/*
 * Provides a Prism dialog view model for building a schedule performance dataset (SPD) from the
 * active Microsoft Project file and exporting it as JSON files or as an Excel workbook. Named
 * settings are kept as JSON files in Settings.DirectoryLocation and listed in SettingsFiles.
 * Choosing one in SelectedSettingsFile fires a PropertyChanged handler that copies the file's
 * values onto the shared Settings instance, which the save, import and export commands then read.
 * OnDialogOpened must run first: it lists the settings files, creates a "None" baseline if none
 * exists and selects it. While generation runs, IsBusy disables every command that observes it.
 */
using MSProjectUtilities.Fields;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms.Utilities;
using ElvaZa.IPMDAR.Models;
using ElvaZa.IPMDAR.Settings;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using CyraVik.Common.Settings;
using System;
using CyraVik.Common.Forms.ViewModels;
using System.Linq;
using System.ComponentModel;
using Microsoft.WindowsAPICodePack.Dialogs;

namespace ElvaZa.IPMDAR.ViewModels
{

    /// <summary>
    /// Adds settings-file management and export commands on top of IPMDARViewModelBase, and
    /// implements IDialogAware so Prism's dialog service can host it.
    /// </summary>
    public class IPMDARExportViewModel : IPMDARViewModelBase, IDialogAware
    {
        #region events
        /// <summary>
        /// Required by IDialogAware so the hosting dialog can be asked to close.
        /// </summary>
        public event Action<IDialogResult> RequestClose;
        private readonly ISPDGenerator _spdGenerator;
        /// <summary>
        /// Progress keeper whose Value is reset to 0 after each JSON export attempt.
        /// </summary>
        private readonly IProgressKeeper _pk;
        /// <summary>
        /// Taken from the host application in the constructor. It receives the full error text,
        /// with stack trace, when SPD generation fails.
        /// </summary>
        private readonly CyraVik.Common.Logging.ISSILogger _logger;
        #endregion

        #region dependency properties

        /// <summary>
        /// Task-level custom field definitions, keyed by Project PjField values. Built in the
        /// constructor with MSPEntityType.Task.
        /// </summary>
        private CustomFieldDefinitionsViewModel<PjField, IMSPField> _taskCustomFieldDefinitionsVM;
        public CustomFieldDefinitionsViewModel<PjField, IMSPField> TaskCustomFieldDefinitionsVM
        {
            get { return _taskCustomFieldDefinitionsVM; }
            set { SetProperty(ref _taskCustomFieldDefinitionsVM, value); }
        }

        private CustomFieldDefinitionsViewModel<PjField, IMSPField> _resourceCustomFieldDefinitionsVM;
        public CustomFieldDefinitionsViewModel<PjField, IMSPField> ResourceCustomFieldDefinitionsVM
        {
            get { return _resourceCustomFieldDefinitionsVM; }
            set { SetProperty(ref _resourceCustomFieldDefinitionsVM, value); }
        }

        /// <summary>
        /// Project-level custom fields, keyed by built-in document properties with string values,
        /// rather than by PjField like the task and resource lists.
        /// </summary>
        private CustomFieldDefinitionsViewModel<MSPBuiltInDocProp, string> _projectCustomFieldDefinitionsVM;
        public CustomFieldDefinitionsViewModel<MSPBuiltInDocProp, string> ProjectCustomFieldDefinitionsVM
        {
            get { return _projectCustomFieldDefinitionsVM; }
            set { SetProperty(ref _projectCustomFieldDefinitionsVM, value); }
        }
        /// <summary>
        /// Holds the names of the .json files in the settings directory without their extension,
        /// oldest first. SetSettingsFiles rebuilds it in place, so bindings to the same collection
        /// keep working.
        /// </summary>
        private ObservableCollection<string> _settingsFiles = new ObservableCollection<string>();
        public ObservableCollection<string> SettingsFiles
        {
            get { return _settingsFiles; }
            set { SetProperty(ref _settingsFiles, value); }
        }
        /// <summary>
        /// Assigning this raises PropertyChanged, which loads "&lt;name&gt;.json" from the settings
        /// directory into Settings. "None" is treated as the default configuration that Save will
        /// not overwrite directly.
        /// </summary>
        private string _selectedSettingsFile;
        public string SelectedSettingsFile
        {
            get { return _selectedSettingsFile; }
            set { SetProperty(ref _selectedSettingsFile, value); }
        }

        /// <summary>
        /// Folder that receives both JSON and Excel exports. It starts under the install directory
        /// and can be changed by the browse command.
        /// </summary>
        private string _outputDirectoryPath;
        public string OutputDirectoryPath
        {
            get { return _outputDirectoryPath; }
            set { SetProperty(ref _outputDirectoryPath, value); }
        }
        #endregion
        public IPMDARExportViewModel(IMSPHelper mspHelper, I_IPMDAR_Settings settings, ISPDGenerator spdGenerator, 
            IProgressKeeper pk, IAldeTix ssiApp) : base(settings)
        {
            Title = "SSI Schedule Performance Dataset (SPD) Exporter";
            _mspHelper = mspHelper;
            _spdGenerator = spdGenerator;
            _pk = pk;
            _logger = ssiApp.Logger;

            // For example, an install directory of C:\App gives C:\App\Exports\SPD. The folder is
            // not created here. The open-folder command creates it when needed.
            OutputDirectoryPath = Path.Combine(ssiApp.InstallDirectory, "Exports", "SPD");
            // All three field-definition view models get the same helper and settings instance and
            // differ only in entity type and key/value types.
            ProjectCustomFieldDefinitionsVM = new CustomFieldDefinitionsViewModel<MSPBuiltInDocProp, string>(mspHelper, settings, MSPEntityType.Project);
            TaskCustomFieldDefinitionsVM = new CustomFieldDefinitionsViewModel<PjField, IMSPField>(mspHelper, settings, MSPEntityType.Task);
            ResourceCustomFieldDefinitionsVM = new CustomFieldDefinitionsViewModel<PjField, IMSPField>(mspHelper, settings, MSPEntityType.Resource);
            Settings = settings;

            // ObservesProperty makes Prism re-evaluate each command's CanExecute whenever IsBusy
            // changes, so these buttons disable during generation. ImportSettingsCommand is not
            // listed here, and its CanExecute always returns true.
            OpenSettingsDirectoryCommand.ObservesProperty(() => IsBusy);
            SaveSettingsCommand.ObservesProperty(() => IsBusy);
            SaveSettingsAsCommand.ObservesProperty(() => IsBusy);
            ExportSPDToExcelCommand.ObservesProperty(() => IsBusy);
            CreateSPDFilesCommand.ObservesProperty(() => IsBusy);
            BrowseForOutputDirectoryCommand.ObservesProperty(() => IsBusy);
            OpenOutputDirectoryCommand.ObservesProperty(() => IsBusy);
            // The subscription is attached last, so the property assignments above do not trigger
            // a settings load.
            PropertyChanged += IPMDARExportViewModel_PropertyChanged;
        }

        private void IPMDARExportViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only a change of selection reloads settings. Changes to other properties, including
            // IsBusy and OutputDirectoryPath, are ignored.
            if (e.PropertyName == nameof(SelectedSettingsFile))
            {
                ChangeSPDSettings();
            }
        }

        private void ChangeSPDSettings()
        {
            // A selection of "Monthly" resolves to <settings dir>\Monthly.json. A null selection
            // concatenates to just ".json".
            var settingsPath = Path.Combine(Settings.DirectoryLocation, SelectedSettingsFile + ".json");
            // If no matching file exists, Settings is left unchanged.
            if (File.Exists(settingsPath))
            {
                var obj = JsonConvert.DeserializeObject<IPMDAR_Settings>(File.ReadAllText(settingsPath));
                SetSettingsObject(obj);
            }
        }

        /// <summary>
        /// Copies each value onto the existing Settings object instead of replacing it, so the
        /// Settings reference held by this view model and passed to the field view models stays the
        /// same. Collections and metadata objects are assigned by reference from the loaded object.
        /// </summary>
        private void SetSettingsObject(IPMDAR_Settings obj)
        {
            Settings.CreateDatasetMetadataFile = obj.CreateDatasetMetadataFile;
            Settings.CreateSoureceSoftwareMetadataFile = obj.CreateSoureceSoftwareMetadataFile;
            Settings.CreateProjectScheduleDataFile = obj.CreateProjectScheduleDataFile;
            Settings.CreateProjectCustomFieldDefinitionsFile = obj.CreateProjectCustomFieldDefinitionsFile;
            Settings.CreateProjectCustomFieldValuesFile = obj.CreateProjectCustomFieldValuesFile;
            Settings.CreateCalendarsFile = obj.CreateCalendarsFile;
            Settings.CreateCalendarWorkshiftsFile = obj.CreateCalendarWorkshiftsFile;
            Settings.CreateCalendarExceptionsFile = obj.CreateCalendarExceptionsFile;
            Settings.CreateTasksFile = obj.CreateTasksFile;
            Settings.CreateTaskScheduleDataFile = obj.CreateTaskScheduleDataFile;
            Settings.CreateTaskCustomFieldDefinitionsFile = obj.CreateTaskCustomFieldDefinitionsFile;
            Settings.CreateTaskCustomFieldValuesFile = obj.CreateTaskCustomFieldValuesFile;
            Settings.CreateTaskContraintsFile = obj.CreateTaskContraintsFile;
            Settings.CreateTaskRelationshipsFile = obj.CreateTaskRelationshipsFile;
            Settings.CreateTaskOutlineStructureFile = obj.CreateTaskOutlineStructureFile;
            Settings.CreateResourcesFile = obj.CreateResourcesFile;
            Settings.CreateResourceCustomFieldDefinitioinsFile = obj.CreateResourceCustomFieldDefinitioinsFile;
            Settings.CreateResourceCustomFieldValuesFile = obj.CreateResourceCustomFieldValuesFile;

            Settings.DatasetMetadata = obj.DatasetMetadata;
            // This call must follow the DatasetMetadata assignment because it writes into
            // Settings.DatasetMetadata. As a result, a reporting period end date stored in a
            // settings file is always replaced by the active project's date.
            SetReportPeriodEndDate();

            Settings.ProjectCustomFieldDefinitions = obj.ProjectCustomFieldDefinitions;

            Settings.TaskFieldData = obj.TaskFieldData;
            Settings.TaskCustomFieldDefinitions = obj.TaskCustomFieldDefinitions;
            Settings.ResourceFieldData = obj.ResourceFieldData;
            Settings.ResourceCustomFieldDefinitions = obj.ResourceCustomFieldDefinitions;

            Settings.TaskSubTypeCrossReferences = obj.TaskSubTypeCrossReferences;
            Settings.TaskPlanningLevelIDCrossReferences = obj.TaskPlanningLevelIDCrossReferences;
            Settings.EarnedValueTechniqueCrossReferences = obj.EarnedValueTechniqueCrossReferences;
            Settings.ElementsOfCostCrossReferences = obj.ElementsOfCostCrossReferences;

            Settings.ExportOption = obj.ExportOption;
            Settings.Name = obj.Name;
        }

        #region dependency commands
        private DelegateCommand _openSettingsDirectoryCommand;
        public DelegateCommand OpenSettingsDirectoryCommand
        {
            get
            {
                // Commands are created lazily on first access and cached in their backing field.
                // The same pattern is used for every command below.
                return _openSettingsDirectoryCommand ?? (_openSettingsDirectoryCommand = new DelegateCommand(ExecuteOpenSettingsDirectoryCommand, CanExecuteOpenSettingsDirectoryCommand));
            }
        }
        void ExecuteOpenSettingsDirectoryCommand()
        {
            // Process.Start with a folder path opens that folder in the Windows shell.
            Process.Start(Settings.DirectoryLocation);
        }
        bool CanExecuteOpenSettingsDirectoryCommand()
        {
            return !IsBusy;
        }
        private DelegateCommand _saveSettingsCommand;
        public DelegateCommand SaveSettingsCommand
        {
            get
            {
                return _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand, CanExecuteSaveSettingsCommand));
            }
        }

        void ExecuteSaveSettingsCommand()
        {
            // The "None" baseline is never saved over by name. Saving it goes through Save As, so
            // the user is prompted for a new name.
            if (SelectedSettingsFile == "None")
            {
                ExecuteSaveSettingsAsCommand();
                return;
            }

            Settings.Save();
            System.Windows.Forms.MessageBox.Show($"The \"{SelectedSettingsFile}\" SPD configuration has been saved with your currently selected options.",
                "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
        }

        bool CanExecuteSaveSettingsCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _saveSettingsAsCommand;
        public DelegateCommand SaveSettingsAsCommand
        {
            get
            {
                return _saveSettingsAsCommand ?? (_saveSettingsAsCommand = new DelegateCommand(ExecuteSaveSettingsAsCommand, CanExecuteSaveSettingsAsCommand));
            }
        }

        /// <summary>
        /// Prompts for a name, prefilled with the current selection unless it is "None", and
        /// rejects invalid path characters. If the prompt is cancelled or SaveAs reports failure,
        /// the list and selection stay as they were.
        /// </summary>
        void ExecuteSaveSettingsAsCommand()
        {
            string defaultText = string.Empty;
            if (SelectedSettingsFile != "None")
            {
                defaultText = SelectedSettingsFile;
            }
            var input = SSIInputBox.Show("Save Current SPD Settings", "Enter a name for the SPD settings. To overwrite existing settings, use the same name.", defaultText, Path.GetInvalidPathChars(), false);
            bool saveSuccessful = false;
            if (input.OK)
            {
                 saveSuccessful = Settings.SaveAs(input.UserInput);
            }
            if (!saveSuccessful)
            {
                return;
            }
            // On success the list is rebuilt from disk and the saved name is selected. For
            // example, entering "Monthly" writes the file, adds "Monthly" to SettingsFiles and
            // selects it, which reloads that file through the PropertyChanged handler.
            SetSettingsFiles();
            SelectedSettingsFile = SettingsFiles.Where(x => x == input.UserInput).FirstOrDefault();
        }


        bool CanExecuteSaveSettingsAsCommand()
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

        /// <summary>
        /// Imports a settings file chosen by the user, copies it into the settings directory if it
        /// lives elsewhere, applies it and selects it.
        /// </summary>
        void ExecuteImportSettingsCommand()
        {
            IPMDAR_Settings impSettings = null;
            var filePath = FileHelper.BrowseForJSONFile("Please select a SPD settings json file.");
            // An empty or whitespace path means the browse dialog returned no file, so nothing
            // happens.
            if (string.IsNullOrWhiteSpace(filePath))
            {
                return;
            }
            var fileInfo = new FileInfo(filePath);
            // The whole file is deserialized before anything is copied or applied. If parsing
            // fails, the user sees a message and Settings and the directory are left untouched.
            try
            {
                impSettings = JsonConvert.DeserializeObject<IPMDAR_Settings>(File.ReadAllText(filePath));
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("The file you selected is not a valid SPD settings file.",
                    "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                return;
            }  

            // The directory names are compared as exact strings, so a difference in case or a
            // trailing separator counts as a different folder and the file is copied.
            if (fileInfo.Directory.FullName != Settings.DirectoryLocation)
            {
                var fileName = FileHelper.GetFileNameWithoutFilePath(filePath);
                try
                {
                    // Copying with overwrite enabled replaces an existing settings file of the
                    // same name. For example, D:\cfg\Monthly.json replaces <settings
                    // dir>\Monthly.json.
                    File.Copy(filePath, Path.Combine(Settings.DirectoryLocation, fileName), true);
                }
                catch (Exception)
                {
                    System.Windows.Forms.MessageBox.Show($"The file you selected could not be copied into the Settings directory.", "CyraVik"
                        , System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                    return;
                }
            }
            // The parsed object is applied directly. The handler is detached for the selection
            // change below, so the file is not read a second time.
            SetSettingsObject(impSettings);
            SetSettingsFiles();
            // Detaching the handler keeps the new selection from firing ChangeSPDSettings while
            // the list entry is matched by name.
            PropertyChanged -= IPMDARExportViewModel_PropertyChanged;
            SelectedSettingsFile = SettingsFiles.FirstOrDefault(f => f == FileHelper.GetFileNameWithoutExtension(filePath,"json"));
            PropertyChanged += IPMDARExportViewModel_PropertyChanged;
        }


        bool CanExecuteImportSettingsCommand()
        {
            return true;
        }

        private DelegateCommand _createSPDFilesCommand;
        public DelegateCommand CreateSPDFilesCommand
        {
            get
            {
                return _createSPDFilesCommand ?? (_createSPDFilesCommand = new DelegateCommand(ExecuteCreateSPDFilesCommand
                    , CanExecuteCreateSPDFilesCommand));
            }
        }
        /// <summary>
        /// Generates the SPD for the active project and writes it as JSON to OutputDirectoryPath,
        /// then opens that folder.
        /// </summary>
        void ExecuteCreateSPDFilesCommand()
        {
            IsBusy = true;
            SchedulePerformanceDataset spd = null;

            string shortErrMsg = string.Empty;
            string fullErrMsg = string.Empty;

            // The specific SPD exception types are caught before the general Exception handler,
            // which must stay last. Each catch builds a short message for the user and a full
            // message, with identifiers and stack trace, for the log.
            try
            {
                spd = _spdGenerator.CreateSchedulePerformanceDataSet(_mspHelper.Application.ActiveProject);
            }
            catch (SPDProjectDataException pde)
            {
                shortErrMsg = "An error occured when generating project level data.";
                fullErrMsg = $"{shortErrMsg}\n\n{pde.Message}\n\n{pde.StackTrace}";
            }
            catch (SPDCalendarDataException cde)
            {
                shortErrMsg = $"An error occured when generating data from calendar {cde.CalendarName}";
                fullErrMsg = $"{shortErrMsg}\n\nCalendar Name = {cde.CalendarName}\n\n{cde.Message}\n\n{cde.StackTrace}";
            }
            catch (SPDResourceDataException rde)
            {
                shortErrMsg = $"An error occured when generating data from resource UID {rde.ResourceUniqueID}";
                fullErrMsg = $"{shortErrMsg}\n\nResource UID = {rde.ResourceUniqueID}\n\n{rde.Message}\n\n{rde.StackTrace}";
            }
            catch (SPDTaskDataException tde)
            {
                shortErrMsg = $"An error occured when generating data from task UID {tde.TaskUniqueID}";
                fullErrMsg = $"{shortErrMsg}\n\nTask UID = {tde.TaskUniqueID}\n\n{tde.Message}\n\n{tde.StackTrace}";
            }
            catch (SPDAssignmentException ade)
            {
                shortErrMsg = $"An error occured when generating data from resource assignment {ade.ResourceName} on task UID {ade.TaskUniqueID}";
                fullErrMsg = $"{shortErrMsg}\n\nTask UID = {ade.TaskUniqueID}\nResource Assignment Name = {ade.ResourceName}\n\n{ade.Message}\n\n{ade.StackTrace}";
            }
            catch (Exception ex)
            {
                shortErrMsg = "An error occured when generating SPD data.";
                fullErrMsg = $"{shortErrMsg}\n\n{ex.Message}\n\n{ex.StackTrace}";
            }

            // shortErrMsg is non-empty only when one of the catches ran. In that case spd is still
            // null, so the export step below is skipped.
            if (!string.IsNullOrWhiteSpace(shortErrMsg))
            {
                _logger.Log(fullErrMsg);
                System.Windows.Forms.MessageBox.Show(shortErrMsg, "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }

            // Exceptions from the JSON export are not caught here. They propagate after the
            // finally block has cleared IsBusy and the progress value.
            try
            {
                if (spd != null)
                {
                    var di = new DirectoryInfo(OutputDirectoryPath);
                    // The current Settings are passed to the export along with the target
                    // directory.
                    spd.ExportToJson(di, Settings);
                    System.Windows.Forms.MessageBox.Show("Done Creating SPD.", "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    System.Diagnostics.Process.Start(di.FullName);
                }
            }
            finally
            {
                IsBusy = false;
                // The progress keeper is reset to 0 whether generation and export succeeded or
                // not.
                _pk.Value = 0;
            }
        }
        bool CanExecuteCreateSPDFilesCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Clears SettingsFiles and refills it from the settings directory.
        /// </summary>
        private void SetSettingsFiles()
        {
            SettingsFiles.Clear();
            SettingsFiles.AddRange(GetSettingsFilesEnumerable());
        }
        private IEnumerable<string> GetSettingsFilesEnumerable()
        {
            // The directory is created if it is missing, so GetFiles does not fail on first use.
            var dirInfo = new DirectoryInfo(Settings.DirectoryLocation);
            if (!dirInfo.Exists)
            {
                dirInfo.Create();
            }
            // The extension test is case-sensitive, so "A.JSON" is skipped. For example, None.json
            // (oldest), Monthly.json and notes.txt produce ["None", "Monthly"].
            return dirInfo.GetFiles().Where(f => f.Extension == ".json")
                .OrderBy(f => f.CreationTime).Distinct().Select(f => FileHelper.GetFileNameWithoutExtension(f.Name, "json"));
        }

        private DelegateCommand _exportSPDToExcelCommand;
        public DelegateCommand ExportSPDToExcelCommand
        {
            get
            {
                return _exportSPDToExcelCommand ?? (_exportSPDToExcelCommand = new DelegateCommand(ExecuteExportSPDToExcelCommand, CanExecuteExportSPDToExcelCommand));
            }
        }

        /// <summary>
        /// This path does not catch exceptions as the JSON path does. If generation throws, IsBusy
        /// is still reset.
        /// </summary>
        void ExecuteExportSPDToExcelCommand()
        {
            IsBusy = true;
            try
            {
                // Unlike the JSON path, this generates and exports without passing Settings, shows
                // no completion message and does not reset the progress keeper.
                var spd = _spdGenerator.CreateSchedulePerformanceDataSet(_mspHelper.Application.ActiveProject);
                var di = new DirectoryInfo(OutputDirectoryPath);
                // The timestamp is Year-Month-Day_Hour_Minute with no zero padding, so nine
                // minutes past the hour is written as 9. Two exports of the same project within
                // one minute get the same file name.
                var fileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()} SPD {string.Format("{0}-{1}-{2}_{3}_{4}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute)}";

                 spd.ExportToExcel(di, fileName);

                // Opens the workbook with the application Windows associates with .xlsx.
                Process.Start(Path.Combine(di.FullName, fileName + ".xlsx"));
            }
            finally
            {
                IsBusy = false;
            }
        }

        bool CanExecuteExportSPDToExcelCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _browseForOutputDirectorCommand;
        public DelegateCommand BrowseForOutputDirectoryCommand
        {
            get
            {
                return _browseForOutputDirectorCommand ?? (_browseForOutputDirectorCommand = new DelegateCommand(ExecuteBrowseForOutputDirectoryCommand, CanExecuteBrowseForOutputDirectoryCommand));
            }
        }
        void ExecuteBrowseForOutputDirectoryCommand()
        {
            // The dialog is used as a folder picker. OutputDirectoryPath changes only when the
            // user confirms a non-empty folder.
            using (var ofd = new CommonOpenFileDialog())
            {
                ofd.IsFolderPicker = true;
                var result = ofd.ShowDialog();
                if (result == CommonFileDialogResult.Ok && !string.IsNullOrWhiteSpace(ofd.FileName))
                {
                    OutputDirectoryPath = ofd.FileName;
                }
            }
        }
        bool CanExecuteBrowseForOutputDirectoryCommand()
        {
            return !IsBusy;
        }

        private DelegateCommand _openOutputDirectoryCommand;
        public DelegateCommand OpenOutputDirectoryCommand
        {
            get
            {
                return _openOutputDirectoryCommand ?? (_openOutputDirectoryCommand = new DelegateCommand(ExecuteOpenOutputDirectoryCommand, CanExecuteOpenOutputDirectoryCommand));
            }
        }
        void ExecuteOpenOutputDirectoryCommand()
        {
            // The folder is created first so the shell always has a folder to open, even before
            // any export has run.
            var dirInfo = new DirectoryInfo(OutputDirectoryPath);
            if (!dirInfo.Exists)
            {
                dirInfo.Create();
            }
            Process.Start(OutputDirectoryPath);
        }
        bool CanExecuteOpenOutputDirectoryCommand()
        {
            return !IsBusy;
        }
        #endregion

        #region IDialogAware Methods
        public bool CanCloseDialog()
        {
            // The dialog may always be closed, including while IsBusy is true.
            return true;
        }
        public void OnDialogClosed()
        {
        }

        /// <summary>
        /// Prepares the dialog each time it opens. It refreshes custom fields through the helper,
        /// rebuilds the settings list, makes sure a "None" settings file exists and selects it.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
            SetSettingsFiles();
            
            // The existence check for "None" ignores case.
            if (SettingsFiles.Where(f => f.Equals("none", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
            {
                // If "None" is missing, Settings is reset to defaults, saved as "None" and
                // appended to the list without rescanning the directory.
                Settings.ResetToDefault();
                Settings.SaveAs("None");
                SettingsFiles.Add("None");
            }
            // Selecting "None" triggers the PropertyChanged handler, which loads None.json into
            // Settings, so each opening starts from the baseline settings.
            SelectedSettingsFile = SettingsFiles.Where(f => f == "None").FirstOrDefault();
        }

        #endregion
        /// <summary>
        /// Picks the reporting period end date from the active project. The status date is used if
        /// set, otherwise the project's current date, otherwise today's date.
        /// </summary>
        private void SetReportPeriodEndDate()
        {
            if (_mspHelper.Application.ActiveProject.HasStatusDate())
            {
                Settings.DatasetMetadata.ReportingPeriodEndDate = _mspHelper.Application.ActiveProject.StatusDate;
            }
            else if (_mspHelper.Application.ActiveProject.HasCurrentDate())
            {
                Settings.DatasetMetadata.ReportingPeriodEndDate = _mspHelper.Application.ActiveProject.CurrentDate;
            }
            else
            {
                Settings.DatasetMetadata.ReportingPeriodEndDate = DateTime.Today;
            }
        }

      
    }
}
