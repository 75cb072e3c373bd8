/*
 * A dialog view model for maintaining a list of enterprise field models and choosing a current
 * department, with both saved through the project server helper. On construction it loads the
 * saved field list and derives the department choices from it, with "None" first. The list can be
 * cleared, replaced from a spreadsheet mapped in a separate importer dialog that returns JSON, or
 * rebuilt by querying the connected PWA server and keeping only names that resolve to enterprise
 * fields. It can also be exported to an Excel workbook on the desktop. The long-running commands
 * share the IsBusy flag, and three of them observe it so their CanExecute state refreshes whenever
 * it changes.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using Microsoft.Win32;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.ProjectServer;
using Prism.Commands;
using Prism.Events;
using Prism.Modularity;
using Prism.Mvvm;
using Prism.Services.Dialogs;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms;
using CyraVik.Common.Logging;
using CyraVik.Common.Extensions;
using CyraVik.WPF.Extended;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using CyraVik.Common.EPPlusExcelUtilities;
using OfficeOpenXml;
using Newtonsoft.Json;
using MibeTra.Views;

namespace MibeTra.ViewModels
{
    public partial class SetupEnterpriseFieldsViewModel : MSProjectViewModelBase, IDialogAware
    {
        #region Properties

        #region IDialogAware Required Implementation
        /// <summary>
        /// Required member of IDialogAware; Prism's dialog service subscribes to it to close the
        /// hosting window.
        /// </summary>
        public event Action<IDialogResult> RequestClose;
        #endregion

        #region IsQueryingPWA
        /// <summary>
        /// True only while the PWA query itself is awaited, whereas IsBusy covers the whole load
        /// including the conversion loop.
        /// </summary>
        private bool _isQueryingPWA;
        public bool IsQueryingPWA
        {
            get { return _isQueryingPWA; }
            set { SetProperty(ref _isQueryingPWA, value); }
        }
        #endregion

        #region EnterpriseFields
        private ObservableCollection<MSPEnterpriseFieldModel> _enterpriseFields;
        public ObservableCollection<MSPEnterpriseFieldModel> EnterpriseFields
        {
            get { return _enterpriseFields; }
            set { SetProperty(ref _enterpriseFields, value); }
        }
        #endregion

        #region EnterpriseDepartments
        /// <summary>
        /// Department choices: "None" first, followed by the distinct departments found on the
        /// fields.
        /// </summary>
        private ObservableCollection<string> _enterpriseDepartments;
        public ObservableCollection<string> EnterpriseDepartments
        {
            get { return _enterpriseDepartments; }
            set { SetProperty(ref _enterpriseDepartments, value); }
        }
        #endregion

        #region SelectedDepartment
        /// <summary>
        /// Written back as the current department on save; null when the saved department is not
        /// among the choices.
        /// </summary>
        private string _selectedDepartment;
        public string SelectedDepartment
        {
            get { return _selectedDepartment; }
            set { SetProperty(ref _selectedDepartment, value); }
        }
        #endregion

        #region ServerURL
        private string _serverURL;
        public string ServerURL
        {
            get { return _serverURL; }
            set { SetProperty(ref _serverURL, value); }
        }
        #endregion

        #region EnterpriseFieldsImportExampleImageSource
        public string _enterpriseFieldsImportExampleImageSource;
        public string EnterpriseFieldsImportExampleImageSource
        {
            get { return _enterpriseFieldsImportExampleImageSource; }
            set { SetProperty(ref _enterpriseFieldsImportExampleImageSource, value); }
        }
        #endregion
        #endregion

        #region CTOR
        public SetupEnterpriseFieldsViewModel(IMSPHelper mspHelper, IDialogService dialogService, ISSIExcelHelper xlHelper, ISSILogger logger) : base(mspHelper)
        {
            _enterpriseFields = new ObservableCollection<MSPEnterpriseFieldModel>();
            // The collection must exist before the Add calls below, which then replace it with a
            // de-duplicated copy.
            _enterpriseDepartments = new ObservableCollection<string>();
            EnterpriseFieldsImportExampleImageSource = FileHelper.FindImageFile("EnterpriseFieldsImportExample");
            _xlHelper = xlHelper;
            _logger = logger;

            Title = "Setup Enterprise Fields";

            //Get Saved Fields & Deptartments
            EnterpriseFields = new ObservableCollection<MSPEnterpriseFieldModel>(_mspHelper.ProjectServer.GetSavedEnterpriseFieldModelsList());
            // "None" is added first, and Distinct keeps the first occurrence in order, so it stays
            // at the top; fields with departments A, B, A give None, A, B.
            EnterpriseDepartments.Add("None");
            EnterpriseFields.ToList().ForEach(ef =>
            {
                if (!string.IsNullOrWhiteSpace(ef.Department))
                {
                    EnterpriseDepartments.Add(ef.Department);
                }
            });

            //get distinct from the collected list and throw that in a new observable collection
            EnterpriseDepartments = new ObservableCollection<string>(EnterpriseDepartments.Distinct());

            // FirstOrDefault yields null when the saved department no longer appears in the list,
            // which leaves nothing selected.
            SelectedDepartment = EnterpriseDepartments.Where(dep => dep == ProjectServerHelper.GetSavedCurrentDepartment()).FirstOrDefault();

            _dialogService = dialogService;

            // ObservesProperty makes Prism raise CanExecuteChanged whenever IsBusy changes, so
            // these commands, whose CanExecute returns !IsBusy, enable and disable with it.
            LoadFieldsFromPWACommand.ObservesProperty(() => IsBusy);
            BrowseToSpreadsheetCommand.ObservesProperty(() => IsBusy);
            ExportEnterpriseFieldsCommand.ObservesProperty(() => IsBusy);
        }
        #endregion

        #region SaveEnterpriseFieldsCommand

        private DelegateCommand _saveEnterpriseFieldsCommand;
        public DelegateCommand SaveEnterpriseFieldsCommand =>
            _saveEnterpriseFieldsCommand ?? (_saveEnterpriseFieldsCommand = new DelegateCommand(ExecuteSaveEnterpriseFieldsCommand));

        /// <summary>
        /// Persists the whole current list and the selected department as they stand, with no
        /// validation, then confirms with a message box.
        /// </summary>
        void ExecuteSaveEnterpriseFieldsCommand()
        {
            _mspHelper.ProjectServer.SaveEnterpriseFieldsList(EnterpriseFields.ToList());
            _mspHelper.ProjectServer.SaveCurrentDepartment(SelectedDepartment);

            System.Windows.Forms.MessageBox.Show("Enterprise data has been saved.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
        }

        #endregion

        #region ClearEnterpriseFieldsCommand
        private DelegateCommand _clearEnterpriseFieldsCommand;
        public DelegateCommand ClearEnterpriseFieldsCommand =>
            _clearEnterpriseFieldsCommand ?? (_clearEnterpriseFieldsCommand = new DelegateCommand(ExecuteClearEnterpriseFieldsCommand));

        void ExecuteClearEnterpriseFieldsCommand()
        {
            // An empty list is left alone without a prompt; otherwise the list is cleared only
            // after a Yes answer.
            if (EnterpriseFields.Any())
            {
                if (System.Windows.Forms.MessageBox.Show("Are you sure you want to clear the Enterprise Fields List?", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                    == System.Windows.Forms.DialogResult.Yes)
                {
                    EnterpriseFields.Clear();
                }
            }
        }
        #endregion

        #region OpenDepartmentsDialogCommand

        private DelegateCommand _openDepartmentsDialogCommand;
        public DelegateCommand OpenDepartmentsDialogCommand =>
            _openDepartmentsDialogCommand ?? (_openDepartmentsDialogCommand = new DelegateCommand(ExecuteOpenDepartmentsDialogCommand, CanExecuteOpenDepartmentsDialogCommand));

        /// <summary>
        /// Opens the "SetupEnterpriseDepartments" dialog in the "DialogShell" window with empty
        /// parameters; the close callback has an empty body, so nothing in this view model is
        /// reloaded afterward.
        /// </summary>
        void ExecuteOpenDepartmentsDialogCommand()
        {
            var p = new DialogParameters();

            _dialogService.ShowDialog("SetupEnterpriseDepartments", p, OnSetupEnterpriseDepartmentsClosed, "DialogShell");
        }

        bool CanExecuteOpenDepartmentsDialogCommand()
        {
            return true;
        }

        void OnSetupEnterpriseDepartmentsClosed(IDialogResult obj)
        {
        }
        #endregion

        #region BrowseToSpreadsheetCommand
        private DelegateCommand _browseToSpreadsheetCommand;
        public DelegateCommand BrowseToSpreadsheetCommand =>
            _browseToSpreadsheetCommand ?? (_browseToSpreadsheetCommand = new DelegateCommand(ExecuteBrowseToSpreadsheetCommand, CanExecuteBrowseToSpreadsheetCommand));

        /// <summary>
        /// Describes four mappable columns and the file picker settings, then hands both to the
        /// "DataSourceImporter" dialog; the imported rows come back through
        /// OnDataSourceImporterClosed.
        /// </summary>
        void ExecuteBrowseToSpreadsheetCommand()
        {
            IsBusy = true;

            var p = new DialogParameters();

            //Specify Mappable properties
            var properties = new List<DataSourceColumn>
            {
                new DataSourceColumn
                {
                    // The width shares .45, .25, .15 and .15 add up to 1.0 of the importer's grid
                    // width.
                    Header = "Field Name",
                    WidthPercentage = .45
                },
                new DataSourceColumn
                {
                    Header = "Department",
                    WidthPercentage = .25
                },
                new DataSourceColumn
                {
                    Header = "Entity Type",
                    WidthPercentage = .15
                },
                new DataSourceColumn
                {
                    Header = "Data Type",
                    WidthPercentage = .15
                }
            };

            //Specify FileDialogSettings
            var fileDialogSettings = new FileDialogSettings
            {
                Filter = @"Excel Files|*.xls;*.xlsx;*.xlsm;*.csv",
                InitialDirectory = string.Empty,
                Title = "Browse for file containing enterprise field data",
                MultiSelect = false
            };

            //pass the parameters
            p.Add("PropertiesToMap", properties);
            p.Add("Title", "Import Enterprise Fields");
            p.Add("FileDialogSettings", fileDialogSettings);
            
            //send it to the BRASATECColumnMapper
            MibeTra.Views.ViewHelper.ShowDialogWindowOffsetCenter("DataSourceImporter", offsetPercentage:.25, p, OnDataSourceImporterClosed);

            IsBusy = false;
        }
        bool CanExecuteBrowseToSpreadsheetCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// A null or empty "SerializedResult" is treated as nothing imported and leaves the current
        /// list unchanged.
        /// </summary>
        void OnDataSourceImporterClosed(IDialogResult obj)
        {
            //interrogate the result
            var r = obj.Parameters.GetValue<string>("SerializedResult");

            if (!string.IsNullOrEmpty(r))
            {
                // Deserialization and de-duplication run before Clear, so a payload that fails to
                // parse shows the format message and keeps the existing list. The JSON text "null"
                // deserializes to null, which makes Distinct throw, and that is caught here too.
                try
                {
                    //deserialize the result data
                    var res = JsonConvert.DeserializeObject<List<MSPEnterpriseFieldModel>>(r);

                    //ensure uniqueness
                    res = res.Distinct(new MSPEnterpriseFieldModelComparer()).ToList();

                    //set the results
                    EnterpriseFields.Clear();
                    EnterpriseFields.AddRange(res);
                    // The department choices are rebuilt from the imported rows;
                    // SelectedDepartment is not reset, so it may hold a value that is no longer
                    // offered.
                    RefeshDepartments();
                }
                catch (Exception)
                {
                    System.Windows.Forms.MessageBox.Show("Imported data does not follow the required data format. Please try again.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                }
            }
        }
        #endregion

        #region RefreshDepartmentsCommand
        private DelegateCommand _refreshDepartmentsCommand;
        public DelegateCommand RefreshDepartmentsCommand =>
            _refreshDepartmentsCommand ?? (_refreshDepartmentsCommand = new DelegateCommand(ExecuteRefreshDepartmentsCommand));

        void ExecuteRefreshDepartmentsCommand()
        {
            RefeshDepartments();
        }

        /// <summary>
        /// Does nothing when the list is empty, so the previous department choices remain.
        /// Otherwise it builds "None" plus the fields' distinct departments.
        /// </summary>
        private void RefeshDepartments()
        {
            if (EnterpriseFields.Any())
            {
                var temp = new List<string>() { "None" };
                temp.AddRange(EnterpriseFields.Select(ef => ef.Department).Distinct());
                // A second Distinct is needed because a field whose department is literally "None"
                // would otherwise duplicate the leading entry.
                temp = temp.Distinct().ToList();
                // Only exact empty strings are removed here, unlike the constructor's
                // IsNullOrWhiteSpace check, so null or whitespace departments would remain as
                // entries.
                temp = temp.Where(s => s != string.Empty).ToList();
                EnterpriseDepartments = new ObservableCollection<string>(temp);
            }
        }
        #endregion

        #region ExportEnterpriseFieldsCommand
        private DelegateCommand _exportEnterpriseFieldsCommand;
        public DelegateCommand ExportEnterpriseFieldsCommand =>
            _exportEnterpriseFieldsCommand ?? (_exportEnterpriseFieldsCommand = new DelegateCommand(ExecuteExportEnterpriseFieldsCommand, CanExecuteExportEnterpriseFieldsCommand));

        /// <summary>
        /// Exports only a non-empty list, writing it to a dated workbook on the desktop and then
        /// opening that file.
        /// </summary>
        void ExecuteExportEnterpriseFieldsCommand()
        {
            IsBusy = true;

            if (EnterpriseFields.Any())
            {
                bool canExport = true;

                // Month and day are not zero-padded, so month 3 and day 5 give "-3-5" rather than
                // "-03-05" in the file name.
                FileInfo fileInfo = new FileInfo(Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop), $"Enterprise Fields {$"{DateTime.Today.Year}-{DateTime.Today.Month}-{DateTime.Today.Day}.xlsx"}"));

                // A same-day export is overwritten by deleting it first. If the delete throws, for
                // example while the workbook is open in Excel, the export is skipped and only the
                // warning is shown.
                if (fileInfo.Exists)
                {
                    try
                    {
                        fileInfo.Delete();
                    }
                    catch (Exception)
                    {
                        System.Windows.Forms.MessageBox.Show($"An Excel file named {fileInfo.Name} is open and must be closed in order to run this operation.", "BRASATEC Tools for Microsoft Project", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                        canExport = false;
                    }
                }

                if (canExport)
                {
                    // The package is saved and disposed before the file is opened, so the workbook
                    // is fully written and released by then.
                    using (ExcelPackage excelPackage = new ExcelPackage(fileInfo))
                    {
                        _xlHelper.CreateExcelSheetFromList(EnterpriseFields, excelPackage, "Enterprise Fields");
                        excelPackage.Save();                        
                    }

                    // Process.Start with a file path opens it through its file association,
                    // normally Excel.
                    Process.Start(fileInfo.FullName);
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("You must add some Enterprise fields in the list before you can export.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }

            IsBusy = false;
        }

        bool CanExecuteExportEnterpriseFieldsCommand()
        {
            return !IsBusy;
        }
        #endregion

        #region LoadFieldsFromPWACommand

        private DelegateCommand _loadFieldsFromPWACommand;
        public DelegateCommand LoadFieldsFromPWACommand =>
            _loadFieldsFromPWACommand ?? (_loadFieldsFromPWACommand = new DelegateCommand(ExecuteLoadFieldsFromPWACommand, CanExecuteLoadFieldsFromPWACommand));

        /// <summary>
        /// Because the method is async void, the command returns at the first await; IsBusy stays
        /// true until the end, which keeps the observed commands disabled in the meantime.
        /// </summary>
        async void ExecuteLoadFieldsFromPWACommand()
        {
            // Returns before any flag is set, so an unconnected Project changes no state.
            if (!_mspHelper.Application.IsConnectedToProjectServer())
            {
                System.Windows.Forms.MessageBox.Show("Microsoft Project is not currently connected to a PWA server. Please connect and try again.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                return;
            }

            IsBusy = true;

            // Starts empty so that a failed query leaves the count at zero and the current list
            // untouched.
            var efieldsDetails = new List<EnterpriseFieldDetails>();
            IsQueryingPWA = true;
            try
            {
                // The query targets the server of Project's active profile.
                efieldsDetails = await _mspHelper.ProjectServer.LoadAllPWAEnterpriseFieldsAsync(_mspHelper.Application.Profiles.ActiveProfile.Server);
            }
            catch (Exception e)
            {
                _logger.Log(e.Message);
                // The error is logged and shown, and execution continues with the empty list
                // rather than returning.
                System.Windows.Forms.MessageBox.Show("Unable to query the PWA server for Enterprise Fields. Please reconnect and try again or manually enter the Enterprise Fields you wish to use below", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }
            IsQueryingPWA = false;

            // The existing list is cleared whenever the server returned at least one entry, even
            // if every entry is skipped below, which would leave the list empty.
            if (efieldsDetails.Count > 0)
            {
                EnterpriseFields.Clear();
            }

            // Each server entry is mapped from its entity type to a PjFieldType, then resolved by
            // name to a Project field constant; only fields that MSPFieldHelper confirms are
            // enterprise fields are added.
            foreach (var detail in efieldsDetails)
            {
                try
                {
                    //convert to pjFieldType
                    PjFieldType ftype = ConvertEnterpriseFieldDetailsEntityToPjFieldType(detail);

                    //convert to PjField
                    PjField field = _mspHelper.Application.FieldNameToFieldConstant2(detail.Name, ftype);

                    //ensure field is Enterprise Field
                    if (MSPFieldHelper.IsFieldAnEnterpriseField(field))
                    {
                        IMSPEnterpriseField eField = (IMSPEnterpriseField)MSPField.FromFieldConstant(field, _mspHelper.Application);
                        // The data type comes from the server entry, not from the field object
                        // Project returns.
                        eField.DataType = detail.DataType;
                        // Loaded fields carry no department, and the department choices are not
                        // rebuilt here, so they keep their earlier values until a refresh.
                        eField.Department = string.Empty;

                        //convert to model
                        MSPEnterpriseFieldModel vm = MSPEnterpriseFieldModel.FromMSPEnterpriseField(eField); ;
                        // Added one at a time, each raising its own collection change for the
                        // bound view.
                        EnterpriseFields.Add(vm);
                    }
                }
                catch (Exception)
                {
                    //noop::FieldNameToFieldConstant2 will throw if the enterpisefield configured in the PWA doesn't exist so we don't care.
                }
            }
            // Only reached when the loop completes; entries that throw during conversion are
            // skipped and never prevent this reset.
            IsBusy = false;
        }

        /// <summary>
        /// Any entity other than Task, Resource or Project falls back to pjTask, the same value as
        /// the initial default.
        /// </summary>
        private static PjFieldType ConvertEnterpriseFieldDetailsEntityToPjFieldType(EnterpriseFieldDetails efDetails)
        {
            var ftype = PjFieldType.pjTask;
            switch (efDetails.Entity)
            {
                case MSPEntityType.Task:
                    ftype = PjFieldType.pjTask;
                    break;
                case MSPEntityType.Resource:
                    ftype = PjFieldType.pjResource;
                    break;
                case MSPEntityType.Project:
                    ftype = PjFieldType.pjProject;
                    break;
                default:
                    ftype = PjFieldType.pjTask;
                    break;
            }

            return ftype;
        }

        bool CanExecuteLoadFieldsFromPWACommand()
        {
            return !IsBusy;
        }

        #endregion

        #region IDialogAware implementation


        /// <summary>
        /// The dialog can always be closed, with no check for unsaved changes.
        /// </summary>
        public bool CanCloseDialog() => true;


        public void OnDialogClosed()
        {
        }
        public void OnDialogOpened(IDialogParameters parameters)
        {
        }
        #endregion
    }
}
