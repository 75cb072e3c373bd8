/*
 * Drives a dialog that converts the external task links of the active MS Project master project
 * into handoff codes and flags. The constructor loads the saved handoff settings and fills the
 * field lists and delimiter choices. It also builds one abbreviation row for the master and one
 * for each subproject. The PropertyChanged handler rebuilds the preview and writes field choices
 * back to the settings object. Abbreviations can be imported as JSON through a DataSourceImporter
 * dialog or exported to Excel. Run checks the rows and stale references, calls the converter
 * between the optimizer start and end calls, and offers an Excel log; every command is disabled
 * while IsBusy is set.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.MultiProject;
using Newtonsoft.Json;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms;
using CyraVik.Common.Logging;
using TalteRo.MultiProject;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Tools;
using MibeTra.Models;
using MibeTra.Views;
using CyraVik.WPF.Extended;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class ExternalDependencyConverterViewModel : MSPExcelExportingViewModel, IDialogAware
    {
        //Events
        public event Action<IDialogResult> RequestClose;

        #region Props
        /// <summary>
        /// One row for the master project and one for each of its subprojects, sorted by name.
        /// Import fills these rows by name. Run refuses to start while any row has a blank
        /// abbreviation. The first row supplies the preview's prefix.
        /// </summary>
        public ObservableCollection<LinkedSubprojectConversionInfo> SubprojectAbbreviations
        {
            get { return _subprojectAbbreviations; }
            set { SetProperty(ref _subprojectAbbreviations, value); }
        }


        public LinkedSubprojectConversionInfo SelectedSubprojectAbbreviation
        {
            get { return _selectedSubprojectAbbreviaton; }
            set { SetProperty(ref _selectedSubprojectAbbreviaton, value); }
        }


        /// <summary>
        /// Text task fields that can be chosen to hold the handoff code.
        /// </summary>
        public ObservableCollection<IMSPField> HandoffCodeFields
        {
            get { return _handoffCodeFields; }
            set { SetProperty(ref _handoffCodeFields, value); }
        }


        public IMSPField SelectedHandoffCodeField
        {
            get { return _selectedHandoffCodeField; }
            set { SetProperty(ref _selectedHandoffCodeField, value); }
        }
        /// <summary>
        /// Flag task fields; the giver and receiver selections both choose from this one list.
        /// </summary>
        public ObservableCollection<IMSPField> HandoffFlagFields
        {
            get { return _handoffFlagFields; }
            set { SetProperty(ref _handoffFlagFields, value); }
        }


        /// <summary>
        /// Assigning this copies the field constant into the shared settings through the
        /// PropertyChanged handler, but only once the constructor has attached that handler.
        /// </summary>
        public IMSPField SelectedGiverFlagField
        {
            get { return _selectedGiverFlagField; }
            set { SetProperty(ref _selectedGiverFlagField, value); }
        }
        public IMSPField SelectedReceiverFlagField
        {
            get { return _selectedReceiverFlagField; }
            set { SetProperty(ref _selectedReceiverFlagField, value); }
        }



        /// <summary>
        /// Holds '-' and '_' after construction; the first one is the default.
        /// </summary>
        public ObservableCollection<char> Delimiters
        {
            get { return _delimiters; }
            set { SetProperty(ref _delimiters, value); }
        }
        public char SelectedDelimiter
        {
            get { return _selectedDelimiter; }
            set { SetProperty(ref _selectedDelimiter, value); }
        }
        /// <summary>
        /// Minimum width to which the handoff number is zero-padded in the preview; it is also
        /// passed to the converter. The default is 3.
        /// </summary>
        public int HandoffNumberDigits
        {
            get { return _handoffNumberDigits; }
            set { SetProperty(ref _handoffNumberDigits, value); }
        }
        public string HandoffPreview
        {
            get { return _handoffPreview; }
            set { SetProperty(ref _handoffPreview, value); }
        }
        /// <summary>
        /// True only during the stale-reference check and the conversion, unlike IsBusy, which also
        /// covers the prompts and the Excel exports.
        /// </summary>
        public bool IsRunning
        {
            get { return _isRunning; }
            set { SetProperty(ref _isRunning, value); }
        }
        #endregion

        #region ctor
        //Funcs

        public ExternalDependencyConverterViewModel(IMSPHelper mspHelper,
            ISSIExcelHelper xlHelper,
            IMultiProjectHandoffSettings multiProjectBaseOptions,
            ExternalDependencyConverter converter,
            ISSILogger logger) : base(mspHelper, xlHelper)
        {
            // The collections must exist before the populate methods call AddRange on them and
            // before SetHandoffPreview reads the first row.
            _subprojectAbbreviations = new ObservableCollection<LinkedSubprojectConversionInfo>();
            _handoffCodeFields = new ObservableCollection<IMSPField>();
            _handoffFlagFields = new ObservableCollection<IMSPField>();
            _delimiters = new ObservableCollection<char>();

            this.Title = "External Dependency Converter";
            // Base folder for all exports; each export type adds its own subfolder under it.
            _exportDirectory = new DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "BRASATEC_Tools", "Exports", "Multi-Project"));

            _converter = converter;
            _logger = logger;

            _multiProjectBaseOptions = multiProjectBaseOptions;
            // The settings are loaded for the active project before the lookups below, because
            // those lookups read the saved field constants from this object.
            _multiProjectBaseOptions.InitializeProperties(_mspHelper.Application.ActiveProject);

            // Custom fields are refreshed first so the lists reflect the project's current custom
            // field definitions.
            _mspHelper.Fields.RefreshCustomFields();
            PopulateMSPFieldObservableCollections();

            // FirstOrDefault leaves a selection null when the saved constant is not among the
            // listed fields.
            SelectedHandoffCodeField = HandoffCodeFields.FirstOrDefault(f => f.FieldConstant == _multiProjectBaseOptions.HandoffCodeField);
            SelectedGiverFlagField = HandoffFlagFields.FirstOrDefault(f => f.FieldConstant == _multiProjectBaseOptions.GiverFlagField);
            SelectedReceiverFlagField = HandoffFlagFields.FirstOrDefault(f => f.FieldConstant == _multiProjectBaseOptions.ReceiverFlagField);


            // These assignments run before the handler is attached at the end, so they neither
            // rebuild the preview nor touch the settings. The preview is built once by hand after
            // the rows exist.
            PopulateDelimiters();
            SelectedDelimiter = Delimiters.First();
            HandoffNumberDigits = 3;

            PopulateSubprojectAbbreviationInfo();
            SetHandoffPreview();

            // ObservesProperty makes Prism re-query CanExecute whenever IsBusy changes, which
            // greys out all three buttons while work is in progress.
            RunCommand.ObservesProperty(() => IsBusy);
            BrowseToSpreadsheetCommand.ObservesProperty(() => IsBusy);
            ExportSubprojectAbbreviationsCommand.ObservesProperty(() => IsBusy);

            // Attached last, so none of the assignments above reach the handler.
            PropertyChanged += ExternalDependencyConverterViewModel_PropertyChanged;
        }


        /// <summary>
        /// Only delimiter and digit-count changes rebuild the preview; changing an abbreviation in
        /// a row does not. The three field selections are mirrored into the settings object as
        /// FieldConstant values.
        /// </summary>
        private void ExternalDependencyConverterViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedDelimiter))
            {
                SetHandoffPreview();
            }
            if (e.PropertyName == nameof(HandoffNumberDigits))
            {
                SetHandoffPreview();
            }
            if (e.PropertyName == nameof(SelectedHandoffCodeField))
            {
                _multiProjectBaseOptions.HandoffCodeField = SelectedHandoffCodeField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedGiverFlagField))
            {
                _multiProjectBaseOptions.GiverFlagField = SelectedGiverFlagField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedReceiverFlagField))
            {
                _multiProjectBaseOptions.ReceiverFlagField = SelectedReceiverFlagField.FieldConstant;
            }
        }

        private void SetHandoffPreview()
        {
            // The list always holds at least the master row, so First has a row to return. A blank
            // abbreviation is shown as "SUB". For example, a blank abbreviation with '-' and 3
            // digits gives "SUB-001", and "ENG" with '_' and 4 digits gives "ENG_0001".
            var subprojectAbbrev = SubprojectAbbreviations.First().SubprojectAbbreviation;
            string abbrev = string.IsNullOrWhiteSpace(subprojectAbbrev) ? "SUB" : subprojectAbbrev;

            // PadLeft never truncates, so a digit count of 0 or 1 still yields "1".
            string code = 1.ToString().PadLeft(HandoffNumberDigits, '0');
            HandoffPreview = $"{abbrev}{SelectedDelimiter}{code}";
        }

        private void PopulateMSPFieldObservableCollections()
        {
            HandoffCodeFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            HandoffFlagFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask));
        }

        private void PopulateDelimiters()
        {
            char[] delims = new char[] { '-', '_' };
            Delimiters.AddRange(delims);
        }

        private void PopulateSubprojectAbbreviationInfo()
        {
            var active = _mspHelper.Application.ActiveProject;
            List<LinkedSubprojectConversionInfo> infoList = new List<LinkedSubprojectConversionInfo>();
            // The master row sets only its name, while each subproject row sets its abbreviation
            // to an empty string explicitly.
            infoList.Add(new LinkedSubprojectConversionInfo
            {
                SubprojectName = active.Name
            });
            foreach (Subproject subproject in active.Subprojects.ToArray())
            {
                infoList.Add(new LinkedSubprojectConversionInfo
                {
                    SubprojectName = subproject.SourceProject.Name,
                    SubprojectAbbreviation = string.Empty
                });
            }
            // Sorting by name means the first row, which the preview uses, is the alphabetically
            // first project and not necessarily the master.
            SubprojectAbbreviations.AddRange(infoList.OrderBy(s => s.SubprojectName));
        }
        #endregion

        #region Commands
        #region Subproject Abbreviations
        /// <summary>
        /// Created on first access and cached, so the ObservesProperty call in the constructor
        /// attaches to the same instance the view binds to.
        /// </summary>
        public DelegateCommand BrowseToSpreadsheetCommand => _browseToSpreadsheetCommand ?? (_browseToSpreadsheetCommand = new DelegateCommand(ExecuteBrowseToSpreadsheetCommand, CanExecuteBrowseToSpreadsheetCommand));

        /// <summary>
        /// Opens the importer with two target columns, name and abbreviation. The headers define
        /// what the importer maps; the percentages set column widths. The result arrives through
        /// OnDataSourceImporterClosed. IsBusy is cleared as soon as the show call returns.
        /// </summary>
        private void ExecuteBrowseToSpreadsheetCommand()
        {
            IsBusy = true;
            var parameters = new DialogParameters();

            var dictionary = new List<DataSourceColumn>();
            dictionary.Add(new DataSourceColumn
            {
                Header = "Subproject Name",
                WidthPercentage = .6
            });
            dictionary.Add(new DataSourceColumn
            {
                Header = "Subproject Abbreviation",
                WidthPercentage = .4
            });

            FileDialogSettings settings = new FileDialogSettings
            {
                Filter = "Excel Files|*.xls;*.xlsx;*.xlsm;*.csv",
                InitialDirectory = string.Empty,
                Title = "Browse for file project abbreviations",
                MultiSelect = false,
            };

            parameters.Add("PropertiesToMap", dictionary);
            parameters.Add("Title", "Import Project Abbreviations");
            parameters.Add("FileDialogSettings", settings);

            ViewHelper.ShowDialogWindowOffsetCenter("DataSourceImporter", .25, parameters, OnDataSourceImporterClosed,true);

            IsBusy = false;
        }

        private bool CanExecuteBrowseToSpreadsheetCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Reads the importer's JSON list and copies each abbreviation onto the row whose name
        /// matches exactly. A null or empty result does nothing. A name with no matching row makes
        /// FirstOrDefault return null and the assignment throw; that lands in the same catch as bad
        /// JSON. Rows updated before the throw keep their new values.
        /// </summary>
        private void OnDataSourceImporterClosed(IDialogResult obj)
        {
            string serString = obj.Parameters.GetValue<string>("SerializedResult");
            if (!string.IsNullOrEmpty(serString))
            {
                try
                {
                    var info = JsonConvert.DeserializeObject<List<LinkedSubprojectConversionInfo>>(serString);
                    foreach (LinkedSubprojectConversionInfo s in info)
                    {
                        SubprojectAbbreviations.FirstOrDefault(x => x.SubprojectName == s.SubprojectName).SubprojectAbbreviation = s.SubprojectAbbreviation;
                    }
                }
                catch (System.Exception)
                {
                    System.Windows.Forms.MessageBox.Show("Imported data does not follow the required data format. Please try again.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Guarded by CanExecuteExportEnterpriseFieldsCommand, which, like the other guards, only
        /// checks IsBusy.
        /// </summary>
        public DelegateCommand ExportSubprojectAbbreviationsCommand => _exportSubprojectAbbreviationsCommand ?? (_exportSubprojectAbbreviationsCommand = new DelegateCommand(ExecuteExportSubprojectAbbreviationsCommand, CanExecuteExportEnterpriseFieldsCommand));

        private void ExecuteExportSubprojectAbbreviationsCommand()
        {
            IsBusy = true;

            if (SubprojectAbbreviations.Any())
            {
                string fileName = _mspHelper.Application.ActiveProject.NameWithoutExtension();

                // Parts are not zero-padded; for example, hour 9, minute 5 and second 7 give
                // "9-5-7".
                string date = DateTime.Now.Year + "-" + DateTime.Now.Month + "-" + DateTime.Now.Day + "_" + DateTime.Now.Hour + "-" + DateTime.Now.Minute + "-" + DateTime.Now.Second;

                // No extension is appended here, so the full name is handed as is to
                // ExportDataToExcel.
                FileInfo exportFile = new FileInfo(Path.Combine(_exportDirectory.FullName, "Subproject Abbreviations", fileName + "_" + "Subproject_Abbreviations_" + date));

                Dictionary<string, IEnumerable<object>> dictionary = new Dictionary<string, IEnumerable<object>>
                {
                    { "Subproject Abbreviations", SubprojectAbbreviations }

                };

                ExportDataToExcel(dictionary, exportFile.FullName);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("No subprojects are in the list to export.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            IsBusy = false;
        }

        private bool CanExecuteExportEnterpriseFieldsCommand()
        {
            return !IsBusy;
        }
        #endregion

        #region Run Button
        public DelegateCommand RunCommand => _runCommand ?? (_runCommand = new DelegateCommand(ExecuteRunCommand, CanExecuteRunCommand));

        private void ExecuteRunCommand()
        {
            // The master row counts as well, so it also needs an abbreviation.
            if(SubprojectAbbreviations.Any(x => string.IsNullOrWhiteSpace(x.SubprojectAbbreviation)))
            {
                System.Windows.Forms.MessageBox.Show("You must give every subproject an abbreviation before proceeding.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                return;
            }

            // Any answer other than Yes returns before IsBusy or the optimizer is touched.
            if(System.Windows.Forms.MessageBox.Show("This tool is about code all tasks in this project with external links with 'Handoff codes' and 'Handoff Flags' that can work with BRASATEC's Multi-Project Tools. All external links will be removed during this process.\n\nIt is highly recommended that you save a copy of this project and it's subprojects before starting this process.\n\nWould you like to continue?", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            IsBusy = true;
            IsRunning = true;

            var proj = _mspHelper.Application.ActiveProject;
            bool success = true;

            // Paired with OptimizeEnd below, which runs after both the stale-reference branch and
            // the caught conversion failure.
            _mspHelper.Optimizer.OptimizeStart(false);

            // Any stale reference clears success, which skips the conversion whether or not the
            // log is downloaded.
            var invalidExternalLinks = _mspHelper.MultiProject.GetInvalidExternalTaskReferences(proj, true);
            // Stale references to external tasks stop the run; the user may also download the log.
            if (invalidExternalLinks.Any())
            {
                success = false;
                if(System.Windows.Forms.MessageBox.Show("This Master Project contains references to external tasks that no longer exist Please resolve these before using this tool. Would you like to download the log?","BRASATEC Tools",System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Stop) == System.Windows.Forms.DialogResult.Yes)
                {
                    Dictionary<string, IEnumerable<object>> dictionary = new Dictionary<string, IEnumerable<object>>();
                    dictionary.Add("Non Existant External Tasks", invalidExternalLinks);

                    // This stamp stops at minutes, so two runs within the same minute produce the
                    // same name.
                    string exportFileName = _mspHelper.Application.ActiveProject.NameWithoutExtension() + "_" + string.Format("Invalid_External_Task_References_{0}-{1}-{2}_{3}-{4}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute);
                    exportFileName = Path.Combine(_exportDirectory.FullName, "Invalid External Task References", exportFileName);
                    IsRunning = false;
                    success = false;
                    ExportDataToExcel(dictionary, exportFileName);
                }
            }

            ExternalLinksConversionResult convertResult = null;

            if (success)
            {
                try
                {
                    // Rows are keyed by name without the ".mpp" extension. Two rows that become
                    // equal after stripping make ToDictionary throw, which the catch below handles
                    // like any conversion error.
                    convertResult = _converter.ConvertExternalDependencies(_mspHelper.Application.ActiveProject, SubprojectAbbreviations.ToDictionary(s => FileHelper.GetFileNameWithoutExtension(s.SubprojectName, ".mpp"), s => s), SelectedDelimiter, HandoffNumberDigits);
                }
                catch(System.Exception e)
                {
                    _logger.Log(e.Message);
                    _logger.Log(e.StackTrace);
                    System.Windows.Forms.MessageBox.Show("An error occured while converting external dependencies", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    success = false;
                }

                // This also runs after a caught exception, because convertResult is still null
                // then, so the user sees the error and then this message.
                if (convertResult == null || convertResult.ConvertedExternalLinks.Count == 0)
                {
                    System.Windows.Forms.MessageBox.Show("No external links were found in this project. No conversion occured.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    success = false;
                }
            }

            _mspHelper.Optimizer.OptimizeEnd();

            IsRunning = false;

            // The success log has two sheets: the converted links and the handoff milestones that
            // were created.
            if (success && convertResult != null)
            {
                if(System.Windows.Forms.MessageBox.Show("All external dependencies have been converted and removed! Would you like to download the log?", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                {
                    Dictionary<string, IEnumerable<object>> dictionary = new Dictionary<string, IEnumerable<object>>();
                    dictionary.Add("Converted External Links", convertResult.ConvertedExternalLinks);
                    dictionary.Add("Created Handoff Milestones", convertResult.CreatedHandoffMilestones);

                    string exportFileName = _mspHelper.Application.ActiveProject.NameWithoutExtension() + "_" + string.Format("External_Link_Conversion_Result_{0}-{1}-{2}_{3}-{4}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute);
                    exportFileName = Path.Combine(_exportDirectory.FullName, "External Link Conversions", exportFileName);

                    ExportDataToExcel(dictionary, exportFileName);
                }
            }

            IsBusy = false;
        }

        private bool CanExecuteRunCommand()
        {
            return !IsBusy;
        }
        #endregion
        #endregion

        #region Overrides
        /// <summary>
        /// The dialog can always be closed and keeps no state to release. Opening it refreshes
        /// custom fields again so fields added since construction can be found.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
        }
        #endregion
    }
}
