/*
 * Lists the external dependencies of the active Microsoft Project master project in a dialog data
 * grid, and lets the user search them, filter the project view to their tasks, export them to
 * Excel and delete one or many. Loading fills AllExternalDependencies, and
 * DisplayedExternalDependencies is rebuilt from it either wholesale or by a debounced search on
 * SearchText. The five commands share IsBusy: each CanExecute returns !IsBusy, and the constructor
 * makes each command observe it. Loading, filtering and deleting bracket their Project calls with
 * Optimizer.OptimizeStart and OptimizeEnd.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using Task = System.Threading.Tasks.Task;
using Microsoft.Practices.ObjectBuilder2;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using Prism.Commands;
using Prism.Services.Dialogs;
using TalteRo;
using MibeTra.Models;
using CyraVik.Common;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.ProgressIndication;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class ExternalDependencyIdentifierViewModel : MSPDataGridViewModelBase, IDialogAware
    {
        /// <summary>
        /// Full unfiltered result of the last load. It is the source for search, Excel export and
        /// the checked-item deletion, so those act on rows hidden by the current search too.
        /// Deletions remove items in place without raising a change for this property.
        /// </summary>
        public List<ExternalDependencyDataGridModel> AllExternalDependencies
        {
            get { return _allExternalDependencies; }
            set { SetProperty(ref _allExternalDependencies, value); }
        }

        /// <summary>
        /// Rows bound to the grid. Search replaces the whole collection rather than editing it,
        /// while reload and deletion clear it or remove from it directly.
        /// </summary>
        public ObservableCollection<ExternalDependencyDataGridModel> DisplayedExternalDependencies
        {
            get { return _displayedExternalDependencies; }
            set { SetProperty(ref _displayedExternalDependencies, value); }
        }

        /// <summary>
        /// Grid row that the double-click filter and the single delete act on.
        /// </summary>
        public ExternalDependencyDataGridModel SelectedExternalDependency
        {
            get { return _selectedExternalDependency; }
            set { SetProperty(ref _selectedExternalDependency, value); }
        }

        /// <summary>
        /// Raised only during loading and multi-delete, separately from IsBusy.
        /// </summary>
        public bool IsProcessing
        {
            get { return _isProcessing; }
            set { SetProperty(ref _isProcessing, value); }
        }

        /// <summary>
        /// Set false at the start of each load and true only when that load finds at least one
        /// dependency.
        /// </summary>
        public bool ListHasExternalDependencies
        {
            get { return _listHasExternalDependencies; }
            set { SetProperty(ref _listHasExternalDependencies, value); }
        }

        public string SearchText
        {
            get { return _searchText; }
            set { SetProperty(ref _searchText, value); }
        }

        public string MasterProjectName
        {
            get { return _masterProjectName; }
            set { SetProperty(ref _masterProjectName, value); }
        }

        /// <summary>
        /// Always taken from AllExternalDependencies.Count after a load or deletion, so it counts
        /// every dependency, not just the rows the search leaves visible.
        /// </summary>
        public int ExternalDependencyCount
        {
            get { return _externalDependencyCount; }
            set { SetProperty(ref _externalDependencyCount, value); }
        }

        public ExternalDependencyDeletionMode DeletionMode
        {
            get { return _deletionMode; }
            set { SetProperty(ref _deletionMode, value); }
        }

        /// <summary>
        /// Both lists start empty, so later Clear and Count calls never meet null before the first
        /// load.
        /// </summary>
        public ExternalDependencyIdentifierViewModel(IMSPHelper mspHelper, CyraVik.Common.EPPlusExcelUtilities.ISSIExcelHelper xlHelper, IAldeTix brasatecApp, IProgressKeeper pk) : base(mspHelper, xlHelper)
        {
            _allExternalDependencies = new List<ExternalDependencyDataGridModel>();
            _displayedExternalDependencies = new ObservableCollection<ExternalDependencyDataGridModel>();
            Title = "Identify External Dependencies";
            _brasatecApp = brasatecApp;
            _pk = pk;
            // Resolves to the user app-data directory plus Exports\External Dependencies.
            _exportDirectory = new System.IO.DirectoryInfo(System.IO.Path.Combine(_brasatecApp.SSIUserAppDataDirectory, "Exports", "External Dependencies"));
            // ObservesProperty makes Prism raise CanExecuteChanged whenever IsBusy changes, so
            // every command's enabled state follows the busy flag.
            GetExternalDependenciesCommand.ObservesProperty(() => IsBusy);
            DoubleClickFilterCommand.ObservesProperty(() => IsBusy);
            ExportExternalDependenciesToExcelCommand.ObservesProperty(() => IsBusy);
            DeleteExternalDependencyCommand.ObservesProperty(() => IsBusy);
            DeleteMultipleExternalDependenciesCommand.ObservesProperty(() => IsBusy);
            // Subscribes the handler that turns SearchText edits into debounced searches; the load
            // command detaches it briefly.
            PropertyChanged += ExternalDependencyIdentifierViewModel_PropertyChanged;
        }

        /// <summary>
        /// Declared async void because it is an event handler; it reacts only to SearchText changes
        /// and awaits the debounced search.
        /// </summary>
        private async void ExternalDependencyIdentifierViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SearchText))
            {
                await ApplySearchWithDelayAsync();
            }
        }

        /// <summary>
        /// Case-insensitive substring match on SearchableText after trimming. For example, "  pump
        /// " becomes "pump" and matches "Main PUMP install". When the full list is empty, the
        /// method returns at once and leaves the displayed rows as they are.
        /// </summary>
        private void ApplySearch()
        {
            if (AllExternalDependencies == null || AllExternalDependencies.Count == 0)
            {
                return;
            }

            string searchText = SearchText?.Trim();

            if (string.IsNullOrWhiteSpace(searchText))
            {
                // A blank or whitespace-only search shows every loaded row.
                DisplayedExternalDependencies = new ObservableCollection<ExternalDependencyDataGridModel>(AllExternalDependencies);
                return;
            }

            // A row with null SearchableText yields a null int?, and null >= 0 is false, so such
            // rows are left out of any non-blank search.
            IEnumerable<ExternalDependencyDataGridModel> filteredCollection = AllExternalDependencies.Where(ed => ed.SearchableText?.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0);
            DisplayedExternalDependencies = new ObservableCollection<ExternalDependencyDataGridModel>(filteredCollection);
        }

        /// <summary>
        /// Debounces search. Each call cancels the previous token source and waits 250 ms on its
        /// own token. For example, typing "a" and then "ab" 100 ms apart cancels the first wait,
        /// and only "ab" is applied 250 ms after the last keystroke.
        /// </summary>
        private async Task ApplySearchWithDelayAsync()
        {
            _searchCancellationTokenSource?.Cancel();
            System.Threading.CancellationTokenSource cts = new System.Threading.CancellationTokenSource();
            _searchCancellationTokenSource = cts;

            try
            {
                await System.Threading.Tasks.Task.Delay(250, cts.Token);

                // Covers cancellation that arrives after the delay has finished but before this
                // continuation runs.
                if (!cts.Token.IsCancellationRequested)
                {
                    ApplySearch();
                }
            }
            catch (System.Threading.Tasks.TaskCanceledException) { /* Swallow and continue. */ }
        }
        #region Commands

        public event Action<IDialogResult> RequestClose;

        /// <summary>
        /// The command is created on first access and cached in its backing field, so later reads
        /// return the same instance that the constructor set to observe IsBusy.
        /// </summary>
        public DelegateCommand GetExternalDependenciesCommand => _getExternalDependenciesCommand ?? (_getExternalDependenciesCommand = new DelegateCommand(ExecuteGetExternalDependenciesCommand, CanExecuteGetExternalDependenciesCommand));

        /// <summary>
        /// Clears all previous results first, so a failed load leaves an empty grid instead of
        /// stale rows.
        /// </summary>
        private void ExecuteGetExternalDependenciesCommand()
        {
            IsBusy = true;
            IsProcessing = true;
            DisplayedExternalDependencies.Clear();
            AllExternalDependencies.Clear();
            ListHasExternalDependencies = false;
            // Detaches the search handler while SearchText is reset, so the reset does not
            // schedule a debounced search while the list is being reloaded.
            PropertyChanged -= ExternalDependencyIdentifierViewModel_PropertyChanged;
            SearchText = string.Empty;
            PropertyChanged += ExternalDependencyIdentifierViewModel_PropertyChanged;

            try
            {
                _mspHelper.Optimizer.OptimizeStart(true);
                Project masterPrj = _mspHelper.Application.ActiveProject;
                List<ExternalDependencyDataGridModel> models = new List<ExternalDependencyDataGridModel>();
                IEnumerable<ExternalDependency> externalDependencies = _mspHelper.MultiProject.GetMasterProjectExternalDependencies(masterPrj, true);
                externalDependencies.ForEach(ed => models.Add(ExternalDependencyDataGridModel.FromExternalDependency(ed, masterPrj)));
                // Wraps the results in a new list and assigns them through the property, which
                // raises the change notification that an in-place Add would not.
                AllExternalDependencies = new List<ExternalDependencyDataGridModel>(models);
                MasterProjectName = masterPrj.NameWithoutExtension();
                ExternalDependencyCount = AllExternalDependencies.Count;

                if (AllExternalDependencies.Count > 0)
                {
                    ListHasExternalDependencies = true;
                    DisplayedExternalDependencies = new ObservableCollection<ExternalDependencyDataGridModel>(AllExternalDependencies);
                }
                else
                {
                    // An empty result is reported to the user but is not treated as an error; the
                    // grid stays empty and the count is 0.
                    MessageBox.Show($"No external dependencies were found in the master project '{MasterProjectName}'.", "No External Dependencies Found", MessageBoxButton.OK, MessageBoxImage.Information);
                }
            }
            catch (Exception ex)
            {
                _brasatecApp.Logger.Log(ex.Message);
                _brasatecApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("Error occurred while getting external dependencies.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
            }

            finally
            {
                // Runs on success and on failure, so the optimizer is always ended and both busy
                // flags always cleared.
                _mspHelper.Optimizer.OptimizeEnd();
                IsProcessing = false;
                IsBusy = false;
            }
        }

        private bool CanExecuteGetExternalDependenciesCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand<MouseEventArgs> DoubleClickFilterCommand => _doubleClickFilterCommand ?? (_doubleClickFilterCommand = new DelegateCommand<MouseEventArgs>(ExecuteDoubleClickFilterCommand, CanExecuteDoubleClickFilterCommand));

        /// <summary>
        /// Collects the master-project UniqueIDs of the dependency's from task and to task, skips
        /// either one without a value, and returns when neither has one. The view is then filtered
        /// to those task UniqueIDs.
        /// </summary>
        private void ExecuteDoubleClickFilterCommand(MouseEventArgs parameter)
        {
            // Returns before any Project call when CanGotoTask rejects the event, so the optimizer
            // is never started on that path.
            if (!CanGotoTask(parameter)) { return; }

            List<string> uniqueIDs = new List<string>();

            if (SelectedExternalDependency.FromMasterUniqueID.HasValue)
            {
                uniqueIDs.Add(SelectedExternalDependency.FromMasterUniqueIDString);
            }

            if (SelectedExternalDependency.ToMasterUniqueID.HasValue)
            {
                uniqueIDs.Add(SelectedExternalDependency.ToMasterUniqueIDString);
            }

            if (uniqueIDs.Count == 0) { return; }

            _mspHelper.Optimizer.OptimizeStart(false);

            try
            {
                // Shows every task before the UniqueID filter is applied.
                _mspHelper.Application.ActiveProject.ShowAll(true);
                MSPViewUtilities.FilterTaskViewForUniqueValues(_mspHelper.Application, PjField.pjTaskUniqueID, uniqueIDs, false);
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("An error occured while filtering for the tasks associated with the external dependency.", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            //Release MSP
            try
            {
                // Moves the selection to the start of the project; failures are ignored because
                // this step only finalizes the view.
                _mspHelper.Application.SelectBeginning();
            }
            catch (Exception)
            { 
                /* Swallow because this is finalizing. */ 
            }

            // Both try blocks above catch every Exception, so this line runs whether or not the
            // filter succeeded.
            _mspHelper.Optimizer.OptimizeEnd();
        }

        private bool CanExecuteDoubleClickFilterCommand(MouseEventArgs parameter)
        {
            return !IsBusy;
        }

        public DelegateCommand ExportExternalDependenciesToExcelCommand => _exportExternalDependenciesToExcelCommand ?? (_exportExternalDependenciesToExcelCommand = new DelegateCommand(ExecuteExportExternalDependenciesToExcelCommand, CanExecuteExportExternalDependenciesToExcelCommand));

        /// <summary>
        /// Exports AllExternalDependencies, not the search-filtered rows, to one worksheet. The
        /// default name is the project name without extension, then "_ExternalDependencies_", then
        /// a 14-digit yyyyMMddHHmmss timestamp.
        /// </summary>
        private void ExecuteExportExternalDependenciesToExcelCommand()
        {
            string defaultFileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()}_ExternalDependencies_{System.DateTime.Now.ToString("yyyyMMddHHmmss")}";
            Dictionary<string, IEnumerable<object>> worksheets = new Dictionary<string, IEnumerable<object>>();
            worksheets.Add("External Dependencies", AllExternalDependencies);
            ExportDataToExcel(worksheets, defaultFileName);
        }

        private bool CanExecuteExportExternalDependenciesToExcelCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand DeleteExternalDependencyCommand => _deleteExternalDependencyCommand ?? (_deleteExternalDependencyCommand = new DelegateCommand(ExecuteDeleteExternalDependencyCommand, CanExecuteDeleteExternalDependencyCommand));

        /// <summary>
        /// Asks for confirmation and, on Yes, deletes the selected dependency while the view model
        /// is busy and the optimizer is started.
        /// </summary>
        private void ExecuteDeleteExternalDependencyCommand()
        {
            MessageBoxResult msgboxReuslt = MessageBox.Show($"Are you sure you want to delete this external dependency?\n\nFrom: {SelectedExternalDependency.FromName} ({SelectedExternalDependency.FromProjectFilePath})\nTo: {SelectedExternalDependency.ToName} ({SelectedExternalDependency.ToProjectFilePath})", "Confirm Delete External Dependency", MessageBoxButton.YesNo, MessageBoxImage.Question);

            if (msgboxReuslt != MessageBoxResult.Yes) { return; }

            IsBusy = true;
            _mspHelper.Optimizer.OptimizeStart(false);

            try
            {
                DeleteExternalDependency(SelectedExternalDependency);
                ExternalDependencyCount = AllExternalDependencies.Count;

            }
            catch (CannotDeleteExternalDependencyException cdede)
            {
                MessageBox.Show(cdede.Message, "BRASATEC Tools", MessageBoxButton.OK, MessageBoxImage.Error);
            }
            catch (Exception ex)
            {
                _brasatecApp.Logger.Log(ex.Message);
                _brasatecApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("Error occurred while deleting external dependency.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
            }

            // Both catches handle every Exception, so the busy flag and the optimizer are restored
            // after a failed delete as well.
            IsBusy = false;
            _mspHelper.Optimizer.OptimizeEnd();
        }

        /// <summary>
        /// The model's Delete runs first, so the row leaves both lists only when that call
        /// succeeds. Any exception is rethrown to the caller with its stack trace, so the method
        /// either returns true or throws and never returns false.
        /// </summary>
        private bool DeleteExternalDependency(ExternalDependencyDataGridModel externalDep)
        {
            try
            {
                externalDep.Delete();
                AllExternalDependencies.Remove(externalDep);
                DisplayedExternalDependencies.Remove(externalDep);
                return true;
            }
            catch (Exception)
            {
                throw;
            }
        }

        private bool CanExecuteDeleteExternalDependencyCommand()
        {
            return !IsBusy;
        }

        public DelegateCommand DeleteMultipleExternalDependenciesCommand => _deleteMultipleExternalDependenciesCommand ?? (_deleteMultipleExternalDependenciesCommand = new DelegateCommand(ExecuteDeleteMultipleExternalDependenciesCommand, CanExecuteDeleteMultipleExternalDependenciesCommand));

        /// <summary>
        /// Deletes every checked dependency in AllExternalDependencies, including checked rows that
        /// the current search hides.
        /// </summary>
        private void ExecuteDeleteMultipleExternalDependenciesCommand()
        {
            List<ExternalDependencyDataGridModel> externalDeps = new List<ExternalDependencyDataGridModel>();
            string locality = string.Empty;

            externalDeps = AllExternalDependencies.Where(ed => ed.IsChecked == true).ToList();
            locality = "checked";

            if (externalDeps.Count == 0)
            {
                // Returns before the confirmation and before any progress or optimizer state is
                // touched.
                MessageBox.Show("No external dependencies are checked for deletion. Check the external dependencies you wish to delete and try again.", "BRASATEC Tools", MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }

            MessageBoxResult msgboxReuslt = MessageBox.Show($"Are you sure you want to delete all {locality} external dependencies?", "Confirm Delete External Dependency", MessageBoxButton.YesNo, MessageBoxImage.Question);

            if (msgboxReuslt != MessageBoxResult.Yes) { return; }

            _pk.SetMessage("Deleting External Dependencies...");
            _pk.Value = 0;
            // Progress max equals the number of checked items, and each item that is handled adds
            // one step.
            _pk.Max = externalDeps.Count;

            //Optimizing
            _mspHelper.Optimizer.OptimizeStart(false);
            IsBusy = true;
            IsProcessing = true;

            List<ExternalDependencyDataGridModel> undeletedExternalDeps = new List<ExternalDependencyDataGridModel>();

            foreach (ExternalDependencyDataGridModel externalDep in externalDeps)
            {
                try
                {
                    // Example: of 5 checked dependencies, 2 throw
                    // CannotDeleteExternalDependencyException. The other 3 leave both lists, the 2
                    // are collected for export, and the loop still finishes.
                    DeleteExternalDependency(externalDep);
                }
                catch (CannotDeleteExternalDependencyException)
                {
                    undeletedExternalDeps.Add(externalDep);
                }
                catch (Exception ex)
                {
                    _brasatecApp.Logger.Log(ex.Message);
                    _brasatecApp.Logger.Log(ex.StackTrace);
                    MessageBox.Show("Error occurred while deleting external dependencies.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
                    // Any other exception stops the loop, so later checked items are not
                    // attempted, and this item's progress step is not counted.
                    break;
                }

                _pk.IncrementProgressValue();
            }

            //Ask to download undeleteable external dependencies
            if (undeletedExternalDeps.Count > 0)
            {
                // Offers an Excel export of the items that this tool could not delete; they remain
                // in both lists.
                MessageBoxResult msgboxResult = MessageBox.Show("Some external dependencies could not be deleted by this tool and will need to be deleted manually. Would you like to download the list?", "BRASATEC Tools", MessageBoxButton.YesNo, MessageBoxImage.Warning);

                if (msgboxResult == MessageBoxResult.Yes)
                {
                    string defaultFileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()}_ExternalDependenciesThatCouldNotBeDeleted_{System.DateTime.Now.ToString("yyyyMMddHHmmss")}";
                    Dictionary<string, IEnumerable<object>> worksheets = new Dictionary<string, IEnumerable<object>>();
                    worksheets.Add("Undeleted External Dependencies", undeletedExternalDeps);
                    ExportDataToExcel(worksheets, defaultFileName);
                }
            }

            // Recounted after the loop, which covers partial deletion, early stop and items that
            // could not be deleted.
            ExternalDependencyCount = AllExternalDependencies.Count;
            IsProcessing = false;
            IsBusy = false;
            //Optimizing
            _mspHelper.Optimizer.OptimizeEnd();
        }

        private bool CanExecuteDeleteMultipleExternalDependenciesCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Part of the Prism dialog contract; closing is never blocked, and the open and close
        /// callbacks below do nothing.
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

        }
        #endregion
    }
}
