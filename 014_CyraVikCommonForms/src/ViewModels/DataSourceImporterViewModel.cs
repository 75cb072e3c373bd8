/*
 * Runs a dialog that lets the user pick a spreadsheet, choose one of its worksheets and map each
 * worksheet column onto a property the caller supplied, then returns the mapped values as text.
 * OnDialogOpened fills DataSourceColumns from the dialog parameters. Browsing to a file loads one
 * DataTableModel per non-empty worksheet, selects the first and builds one DataMappingModel per
 * column with a default pick. A DataMappingChangedEvent reloads that column's records in the
 * background, with per-column tokens and a pending-load counter deciding which results are kept
 * and when IsBusy clears. The import command turns every loaded record into text and closes the
 * dialog with it.
 */
using OfficeOpenXml;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.Models;
using CyraVik.Common.FileServices;
using CyraVik.WPF.Extended;
using CyraVik.WPF.Extended.BRASATECPrimitiveDataGridModels;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using DialogResult = Prism.Services.Dialogs.DialogResult;

namespace CyraVik.Common.Forms.ViewModels
{
    public class DataSourceImporterViewModel : CommonViewModelBase, IDialogAware
    {
        /// <summary>
        /// Parameters builds a new empty DialogParameters on every read, so a value added through
        /// it is gone at the next read; only Result holds a value.
        /// </summary>
        public class DataImportResult : IDialogResult
        {
            public IDialogParameters Parameters => new DialogParameters();

            public ButtonResult Result { get; set; }
        }

        /// <summary>
        /// File kinds that GetDataSourceFileType picks from the path's extension.
        /// </summary>
        enum DataSourceFileType
        {
            excel = 0,
            csv = 1,
            txt = 2,
            mdb = 3
        }

        ObservableCollection<DataMappingModel> _dataMapping = new ObservableCollection<DataMappingModel>();
        /// <summary>
        /// The properties to fill, replaced in OnDialogOpened; each Header is matched against
        /// DataMappingModel.PropertyName, and its Records list receives the loaded values.
        /// </summary>
        BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> dataSourceColumns = new BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>();
        ObservableCollection<DataTableModel> _dataTables = new ObservableCollection<DataTableModel>();

        readonly IEventAggregator eventAggregator;

        string _dataSourceFilePath;
        DataTableModel _selectedDataTable;
        bool _canMap;
        int _uiWidth;
        int _uiHeight;
        bool _showProgressBar;

        /// <summary>
        /// Newest load per column: each LoadDataColumnRecords call stores a fresh object here and,
        /// once its await completes, writes records only if that object is still stored, so an
        /// older load finishing after a newer one is dropped.
        /// </summary>
        readonly Dictionary<IDataSourceColumn, object> _columnLoadTokens = new Dictionary<IDataSourceColumn, object>();
        /// <summary>
        /// Incremented when each record load starts and decremented when it ends, stale or not;
        /// IsBusy is cleared only when it returns to zero.
        /// </summary>
        int _pendingRecordLoads;

        FileDialogSettings _fileDialogSettings;

        DelegateCommand _browseToDataSourceCommand;
        DelegateCommand _importDataCommand;

        /// <summary>
        /// Both subscriptions wire the flow: a SelectedDataTable change rebuilds the mapping, and a
        /// DataMappingChangedEvent reloads one column.
        /// </summary>
        public DataSourceImporterViewModel(IEventAggregator eventAggregator)
        {
            IsBusy = false;
            CanMap = false;
            ShowProgressBar = false;

            this.eventAggregator = eventAggregator;

            this.PropertyChanged += DataSourceImporterViewModel_PropertyChanged;

            this.eventAggregator.GetEvent<DataMappingChangedEvent>().Subscribe(UpdateDataColumn);
        }

        /// <summary>
        /// Reloads only the first column whose Header equals the map's PropertyName; a map with no
        /// matching column is ignored.
        /// </summary>
        private void UpdateDataColumn(DataMappingModel dataMap)
        {
            //get data columns that match datamap
            var columnToUpdate = DataSourceColumns.Where(dsc => dsc.Header == dataMap.PropertyName).FirstOrDefault();
            if (columnToUpdate != null)
            {
                var previousCursor = System.Windows.Forms.Cursor.Current;
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                IsBusy = true;

                // Records are cleared before the reload starts. Because LoadDataColumnRecords is
                // async void and returns at its first await, the cursor is restored while the
                // records are still loading; IsBusy is cleared when the last load finishes.
                columnToUpdate.Records.Clear();
                LoadDataColumnRecords(columnToUpdate, dataMap);

                System.Windows.Forms.Cursor.Current = previousCursor;
            }
        }

        /// <summary>
        /// Reacts to SelectedDataTable only; ExecuteBrowseToDataSourceCommand detaches this handler
        /// while it sets the table itself.
        /// </summary>
        private void DataSourceImporterViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedDataTable))
            {
                LoadDataMapping();
            }
        }

        #region Methods
        /// <summary>
        /// A null file type, from a blank path or an unrecognized extension, matches no case and
        /// loads nothing.
        /// </summary>
        private void LoadDataTables()
        {
            var fileType = GetDataSourceFileType();

            switch (fileType)
            {
                case DataSourceFileType.excel:
                    {
                        LoadExcelDataTables(DataSourceFilePath);
                        break;
                    }
                case DataSourceFileType.csv:
                    {
                        break;
                    }
                case DataSourceFileType.txt:
                    {
                        break;
                    }
                case DataSourceFileType.mdb:
                    {
                        break;
                    }
            }
        }

        /// <summary>
        /// Adds one table per worksheet that has any cells and skips empty sheets.
        /// FileShare.ReadWrite lets the file open even while another process holds it open for
        /// writing.
        /// </summary>
        void LoadExcelDataTables(string excelFilePath)
        {
            using (var excel = new ExcelPackage(new FileStream(excelFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
            {
                foreach (var worksheet in excel.Workbook.Worksheets)
                {
                    var dataTableModel = new DataTableModel(worksheet.Name);

                    if (worksheet.Dimension != null)
                    {
                        var endingColumn = worksheet.Dimension.End.Column;
                        for (var columnCounter = 1; columnCounter <= endingColumn; columnCounter++)
                        {
                            // Headers always come from row 1 and columns always start at 1,
                            // whatever Dimension.Start is; the address is the column letter, so
                            // column 28 gives "AB".
                            var headerContent = worksheet.Cells[1, columnCounter].Text;
                            var headerAddress = OfficeOpenXml.ExcelCellAddress.GetColumnLetter(columnCounter);
                            dataTableModel.AddColumnHeader(headerContent, headerAddress);
                        }

                        DataTables.Add(dataTableModel);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds DataMapping with one entry per DataSourceColumns item, in order, each with its
        /// own collection over the selected table's header options. The default pick is the option
        /// whose CustomName equals the property name; failing that, the option at the property's
        /// position; once that position reaches the last option, the last option. Example with
        /// options A, B, C and five unmatched properties: A, B, C, C, C. With no options the pick
        /// is null.
        /// </summary>
        void LoadDataMapping()
        {
            if (this.SelectedDataTable != null)
            {
                this.DataMapping.Clear();
                var dataMappingSelections = this.SelectedDataTable.GetColumnHeaders();
                var dataMappingSelectionIndex = 0;
                foreach (var header in this.DataSourceColumns)
                {
                    var dmm = new DataMappingModel
                    {
                        PropertyName = header.Header,
                        SelectionOptions = new ObservableCollection<DataMappingSelection>(dataMappingSelections)
                    };
                    this.DataMapping.Add(dmm);

                    var currentSelection = dmm.SelectionOptions.Where(x => x.CustomName == dmm.PropertyName).FirstOrDefault();
                    if (currentSelection != null)
                    {
                        dmm.CurrentSelection = currentSelection;
                    }
                    else if (dataMappingSelectionIndex + 1 >= dataMappingSelections.Length)
                    {
                        dmm.CurrentSelection = dmm.SelectionOptions.LastOrDefault();
                    }
                    else
                    {
                        dmm.CurrentSelection = dmm.SelectionOptions[dataMappingSelectionIndex];
                    }

                    dataMappingSelectionIndex++;
                }
            }
        }

        /// <summary>
        /// Any extension containing ".xl" counts as excel, so ".xls", ".xlsx" and ".xlsm" all
        /// match; the other kinds need an exact match. Both tests are case-sensitive, so ".CSV"
        /// gives null.
        /// </summary>
        DataSourceFileType? GetDataSourceFileType()
        {
            if (string.IsNullOrWhiteSpace(DataSourceFilePath))
            {
                return null;
            }

            var fileInfo = new FileInfo(DataSourceFilePath);
            if (fileInfo.Extension.Contains(".xl"))
            {
                return DataSourceFileType.excel;
            }
            else if (fileInfo.Extension == ".csv")
            {
                return DataSourceFileType.csv;
            }
            else if (fileInfo.Extension == ".txt")
            {
                return DataSourceFileType.txt;
            }
            else if (fileInfo.Extension == ".mdb")
            {
                return DataSourceFileType.mdb;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Lazily yields consecutive chunks; the float division rounds the count up, so 10 items
        /// with size 4 give chunks of 4, 4 and 2, and an empty array gives none.
        /// </summary>
        public static IEnumerable<IEnumerable<T>> Split<T>(T[] array, int size)
        {
            for (var i = 0; i < (float)array.Length / size; i++)
            {
                yield return array.Skip(i * size).Take(size);
            }
        }

        /// <summary>
        /// async void: callers cannot await this or observe its exceptions; an exception from the
        /// excel load is caught and leaves the column empty.
        /// </summary>
        async void LoadDataColumnRecords(IDataSourceColumn dcm, DataMappingModel dmm)
        {
            // The token and the pending count are recorded before the first await, so a newer call
            // started while this one is reading replaces the token in time.
            var loadToken = new object();
            _columnLoadTokens[dcm] = loadToken;
            _pendingRecordLoads++;
            var dataSourceType = GetDataSourceFileType();
            switch (dataSourceType)
            {
                case DataSourceFileType.excel:
                    {
                        IDataColumnRecord[] newRecords;
                        try
                        {
                            // The workbook is read on a thread-pool thread; a failed read becomes
                            // an empty result rather than leaving the column's old records.
                            newRecords = await LoadExcelColumnRecordsAsync(dcm, dmm);
                        }
                        catch (Exception)
                        {
                            newRecords = new IDataColumnRecord[0];
                        }
                        // A newer load for this column has started since this one began, so its
                        // results are dropped; the counter below is still decremented.
                        if (_columnLoadTokens[dcm] != loadToken)
                        {
                            break;
                        }
                        dcm.Records.Clear();
                        foreach (var newRecord in newRecords)
                        {
                            dcm.Records.Add(newRecord);
                        }

                        break;
                    }
                case DataSourceFileType.csv:
                    {
                        break;
                    }
                case DataSourceFileType.txt:
                    {
                        break;
                    }
                case DataSourceFileType.mdb:
                    {
                        break;
                    }
            }
            // Reached on every path, including stale and non-excel ones, so each increment above
            // is matched.
            if (--_pendingRecordLoads == 0)
            {
                IsBusy = false;
            }
        }

        /// <summary>
        /// Finds the selected worksheet by name and the column whose letter equals the mapping's
        /// CurrentSelection.ID, then collects the cell text from the sheet's first used row to its
        /// last used row. It reads DataSourceFilePath and SelectedDataTable when the task runs, not
        /// when the load was requested. An ID matching no column in range gives an empty array.
        /// </summary>
        IDataColumnRecord[] LoadExcelColumnRecords(IDataSourceColumn dcm, DataMappingModel dmm)
        {
            var records = new List<IDataColumnRecord>();
            using (var excel = new ExcelPackage(new FileStream(DataSourceFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
            {
                var worksheet = excel.Workbook.Worksheets.Where(s => s.Name == this.SelectedDataTable.Name).FirstOrDefault();

                var endingColumn = worksheet.Dimension.End.Column;
                var endRow = worksheet.Dimension.End.Row;
                var startingRow = worksheet.Dimension.Start.Row;

                for (var columnCounter = 1; columnCounter <= endingColumn; columnCounter++)
                {
                    //find column that matches the map
                    if (ExcelCellAddress.GetColumnLetter(columnCounter) == dmm.CurrentSelection.ID)
                    {
                        // The first used cell counts as a header and is skipped when it equals a
                        // non-blank CustomName. Example: used rows 1 to 10 with "Name" in row 1
                        // and CustomName "Name" give rows 2 to 10, nine records.
                        if (!string.IsNullOrWhiteSpace(dmm.CurrentSelection.CustomName) && worksheet.Cells[startingRow, columnCounter].Text == dmm.CurrentSelection.CustomName)
                        {
                            startingRow++;
                        }
                        for (var rowCounter = startingRow; rowCounter <= endRow; rowCounter++)
                        {
                            records.Add(new DataColumnRecord(worksheet.Cells[rowCounter, columnCounter].Text));
                        }
                        break;
                    }
                }
            }

            return records.ToArray();
        }

        /// <summary>
        /// Task.Run moves the file read off the calling thread; its exceptions surface at the await
        /// in LoadDataColumnRecords.
        /// </summary>
        Task<IDataColumnRecord[]> LoadExcelColumnRecordsAsync(IDataSourceColumn dcm, DataMappingModel dmm)
        {
            return Task.Run(() => LoadExcelColumnRecords(dcm, dmm));
        }
        #endregion

        #region PropertyChangedCallbacks
        public DelegateCommand BrowseToDataSourceCommand => _browseToDataSourceCommand ?? (_browseToDataSourceCommand = new DelegateCommand(ExecuteBrowseToDataSourceCommand));

        /// <summary>
        /// A blank browse result and a path that no longer exists are both thrown and end in the
        /// catch without changing any data. Choosing the current path again changes nothing.
        /// </summary>
        void ExecuteBrowseToDataSourceCommand()
        {
            try
            {
                var startingPath = _fileDialogSettings.InitialDirectory;
                var result = FileHelper.BrowseForFile(_fileDialogSettings.Title, _fileDialogSettings.Filter);
                if (string.IsNullOrWhiteSpace(result))
                {
                    throw new Exception("File is empty.");
                }
                if (!File.Exists(result))
                {
                    throw new Exception(result + " has been moved or is not accessible.");
                }

                if (result != this.DataSourceFilePath)
                {
                    //suspend propertychanged callback to prevent loading datamapping twice
                    this.PropertyChanged -= DataSourceImporterViewModel_PropertyChanged;

                    this.DataSourceFilePath = result;
                    this.DataTables.Clear();
                    this.DataMapping.Clear();
                    // The collections are cleared first, so tables and mappings from the previous
                    // file never mix with the new ones.
                    LoadDataTables();
                    if (this.DataTables.Any())
                    {
                        this.SelectedDataTable = this.DataTables.FirstOrDefault();
                    }
                    // Needed here because the handler is detached, so setting SelectedDataTable
                    // above did not build the mapping.
                    LoadDataMapping();

                    //resume propertychanged callback
                    this.PropertyChanged += DataSourceImporterViewModel_PropertyChanged;

                    if (IsDataSourceMappable())
                    {
                        this.CanMap = true;
                    }
                    else
                    {
                        this.CanMap = false;
                    }
                }
            }
            catch (Exception)
            {
                // Removing before adding leaves exactly one subscription, whether the failure came
                // before or after the handler was detached.
                this.PropertyChanged -= DataSourceImporterViewModel_PropertyChanged;
                this.PropertyChanged += DataSourceImporterViewModel_PropertyChanged;
            }
        }

        /// <summary>
        /// True for excel and mdb paths; false for csv, txt, a blank path or an unrecognized
        /// extension.
        /// </summary>
        bool IsDataSourceMappable()
        {
            var fileType = GetDataSourceFileType();
            if (fileType.HasValue)
            {
                switch (fileType)
                {
                    case DataSourceFileType.excel:
                        return true;
                    case DataSourceFileType.csv:
                        return false;
                    case DataSourceFileType.txt:
                        return false;
                    case DataSourceFileType.mdb:
                        return true;
                }
            }
            return false;
        }
        #endregion

        #region Execution Commands

        public DelegateCommand ImportDataCommand => _importDataCommand ?? (_importDataCommand = new DelegateCommand(ExecuteImportDataCommand));

        /// <summary>
        /// The text is built on a worker thread while IsBusy and ShowProgressBar are on, then
        /// stored under "SerializedResult", and the dialog closes through RequestClose.
        /// </summary>
        async void ExecuteImportDataCommand()
        {

            var result = new DialogResult();

            IsBusy = true;
            ShowProgressBar = true;

            var serializedPreview = await Task.Run(() => SerializePreview());
            result.Parameters.Add("SerializedResult", serializedPreview);

            ShowProgressBar = false;
            IsBusy = false;

            this.RequestClose?.Invoke(result);
        }

        /// <summary>
        /// Emits one bracketed block per row index up to the longest column's record count, each
        /// holding a "Header": "value" pair for every column, with a comma after each pair and each
        /// block. Values are inserted as they are. Example: column A with 2 records and B with 1
        /// give two blocks, the second with B as "". No records at all give an empty string.
        /// </summary>
        string SerializePreview()
        {
            string propContent;
            var properties = DataSourceColumns.Select(c => c.Header).ToList();
            var maxRows = DataSourceColumns.Select(c => c.Records.Count).Max();
            if (maxRows > 0)
            {
                propContent = "[";
                for (int i = 0; i < maxRows; i++)
                {
                    propContent += "\n  {";
                    foreach (var prop in properties)
                    {
                        // Duplicate headers all read from the first column with that header.
                        var matchingPropColumn = DataSourceColumns.Where(c => c.Header == prop).FirstOrDefault();
                        string value;
                        try
                        {
                            // A column shorter than the current row index throws here and
                            // contributes an empty string instead.
                            value = matchingPropColumn.Records[i].Value;
                        }
                        catch (Exception e)
                        {
                            value = string.Empty;
                        }
                        if (matchingPropColumn != null)
                        {
                            propContent += "\n     \"" + prop + "\": \"" + value + "\",";
                        }
                    }
                    propContent += "\n  },";
                }
                propContent += "\n]";
            }
            else
            {
                propContent = string.Empty;
            }

            return propContent;
        }
        #endregion

        #region IDialogAware methods. Not necessarily utilized but has to exist
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        /// <summary>
        /// Must run before browsing, because ExecuteBrowseToDataSourceCommand reads
        /// _fileDialogSettings. It reads the "PropertiesToMap", "Title" and "FileDialogSettings"
        /// parameters and replaces DataSourceColumns with a new collection.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            DataSourceColumns = new BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>();
            DataSourceColumns.AddRange(parameters.GetValue<IEnumerable<IDataSourceColumn>>("PropertiesToMap"));
            Title = parameters.GetValue<string>("Title");
            _fileDialogSettings = parameters.GetValue<FileDialogSettings>("FileDialogSettings");
            AdjustUIDimensions();
        }

        /// <summary>
        /// Adds 150 wide and 120 tall per column to the current size, then raises it to at least
        /// 400 by 450. Example: 2 columns from zero give 300 by 240, raised to 400 by 450; 4
        /// columns give 600 by 480.
        /// </summary>
        private void AdjustUIDimensions()
        {
            for(var count = 0; count < DataSourceColumns.Count; count++)
            {
                UIWidth += 150;
                UIHeight += 120;
            }

            if(UIWidth < 400)
            {
                UIWidth = 400;
            }

            if (UIHeight < 450)
            {
                UIHeight = 450;
            }
        }

        public event Action<IDialogResult> RequestClose;
        #endregion

        #region Public Properties
        public string DataSourceFilePath
        {
            get { return _dataSourceFilePath; }
            set { SetProperty(ref _dataSourceFilePath, value); }
        }
        public ObservableCollection<DataMappingModel> DataMapping
        {
            get { return _dataMapping; }
            set { SetProperty(ref _dataMapping, value); }
        }
        public BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> DataSourceColumns
        {
            get { return dataSourceColumns; }
            set { SetProperty(ref dataSourceColumns, value); }
        }
        public ObservableCollection<DataTableModel> DataTables
        {
            get { return _dataTables; }
            set { SetProperty(ref _dataTables, value); }
        }
        /// <summary>
        /// Assigning a different table rebuilds DataMapping through
        /// DataSourceImporterViewModel_PropertyChanged while that handler is attached.
        /// </summary>
        public DataTableModel SelectedDataTable
        {
            get { return _selectedDataTable; }
            set { SetProperty(ref _selectedDataTable, value); }
        }
        /// <summary>
        /// Set after each successful browse from IsDataSourceMappable.
        /// </summary>
        public bool CanMap
        {
            get { return _canMap; }
            set { SetProperty(ref _canMap, value); }
        }
        public int UIWidth
        {
            get { return _uiWidth; }
            set { SetProperty(ref _uiWidth, value); }
        }
        public int UIHeight
        {
            get { return _uiHeight; }
            set { SetProperty(ref _uiHeight, value); }
        }
        public bool ShowProgressBar
        {
            get { return _showProgressBar; }
            set { SetProperty(ref _showProgressBar, value); }
        }
        #endregion
    }
}
