/*
 * Loads the cross-project handoffs of the active Microsoft Project file into a giver list and a
 * receiver list for a Prism dialog. The user can filter the project view to those tasks, jump to a
 * task by double-clicking, export the lists to Excel, or open a settings dialog. The constructor
 * sets placeholder messages, initializes the handoff options against the active project and fills
 * the field pickers. Each refresh rebuilds one or both lists and then works out the HasGivers,
 * HasReceivers and HasAnyHandoffs flags and the empty-list messages. When the settings dialog
 * closes, those messages are worked out again. Every command except double-click is disabled while
 * IsBusy is set.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.MultiProject;
using Prism.Commands;
using Prism.Services.Dialogs;
using TalteRo.MultiProject;
using MibeTra.Models;
using MibeTra.Views;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Input;

namespace MibeTra.ViewModels.MultiProject
{
    /// <summary>
    /// Acts as the content of a Prism dialog through IDialogAware, and gets its Project and Excel
    /// helpers through the base class constructor.
    /// </summary>
    public class HandoffIdentifierViewModel: MSPDataGridViewModelBase, IDialogAware
    {
        #region Private Fields

        private ObservableCollection<CrossProjectDependencyModel> _givers;
        private CrossProjectDependencyModel _selectedGiver;
        private ObservableCollection<CrossProjectDependencyModel> _receivers;
        private CrossProjectDependencyModel _selectedReceiver;
        private IMultiProjectHandoffGeneral _handoffGeneral;
        private ObservableCollection<IMSPField> _handoffCodeFields;
        private IMSPField _selectedHandoffCodeField;
        private ObservableCollection<IMSPField> _flagFields;
        private IMSPField _selectedGiverFlagField;
        private IMSPField _selectedReceiverFlagField;
        /// <summary>
        /// These three flags are set only by the refresh command, and HasAnyHandoffs is true when
        /// either list holds items after the most recent refresh.
        /// </summary>
        private bool _hasGivers;
        private bool _hasReceivers;
        private bool _hasAnyHandoffs;
        /// <summary>
        /// A message that still holds the word "Click" marks a list that has never been loaded;
        /// OnHandoffSettingsClosed relies on that word.
        /// </summary>
        private string _missingGiversMessage;
        private string _missingReceiversMessage;
        private bool _isLoadingHandoffs;
        private IMSPIntegratedProjectHelper _mph;
        /// <summary>
        /// The command fields start null and are created on first access by their matching
        /// properties.
        /// </summary>
        private DelegateCommand<string> _refreshHandoffsCommand;
        private DelegateCommand<string> _filterForHandoffsCommand;
        private DelegateCommand<MouseEventArgs> _doubleClickGoToCommand;
        private DelegateCommand<string> _exportHandoffsToExcelCommand;
        private DelegateCommand _openHandoffSettingsCommand;

        #endregion // Private Fields

        #region Constructor

        /// <summary>
        /// Assigns HandoffGeneral before InitializeProperties and PopulateFields, because both read
        /// HandoffGeneral.BaseOptions.
        /// </summary>
        public HandoffIdentifierViewModel(
            IMSPHelper mspHelper, 
            IMultiProjectHandoffGeneral handoffGeneral,
            IMSPIntegratedProjectHelper mph,
            ISSIExcelHelper xlHelper,
            IAldeTix brasatecApp) : base(mspHelper, xlHelper)
        {
            Givers = new ObservableCollection<CrossProjectDependencyModel>();
            Receivers = new ObservableCollection<CrossProjectDependencyModel>();
            HandoffCodeFields = new ObservableCollection<IMSPField>();
            FlagFields = new ObservableCollection<IMSPField>();
            HasGivers = false;
            // The placeholder names the giver from the handoff options, so a name of "Giver" gives
            // "Click the refresh button to load Giver data...".
            MissingGiversMessage = $"Click the refresh button to load {handoffGeneral.BaseOptions.GiverName} data...";
            HasReceivers = false;
            MissingReceiversMessage = $"Click the refresh button to load {handoffGeneral.BaseOptions.ReceiverName} data...";
            Title = "Handoff Identifier";
            HandoffGeneral = handoffGeneral;
            _mph = mph;
            // Exports go to the folder Exports\Multi-Project\Handoff Info under the application's
            // install directory.
            _exportDirectory = new DirectoryInfo(Path.Combine(brasatecApp.InstallDirectory, "Exports", "Multi-Project", "Handoff Info"));
            // Must run before PopulateFields, which matches the pickers against the option field
            // constants set for this project.
            HandoffGeneral.BaseOptions.InitializeProperties(_mspHelper.Application.ActiveProject);
            PopulateFields();
            // Reading each command property here creates the command, and ObservesProperty makes
            // it re-query CanExecute whenever IsBusy raises a change.
            RefreshHandoffsCommand.ObservesProperty(() => IsBusy);
            FilterForHandoffsCommand.ObservesProperty(() => IsBusy);
            ExportHandoffsToExcelCommand.ObservesProperty(() => IsBusy);
            OpenHandoffSettingsCommand.ObservesProperty(() => IsBusy);
        }

        #endregion // Constructor

        #region Public Properties

        public ObservableCollection<CrossProjectDependencyModel> Givers
        {
            get => _givers;
            set => SetProperty(ref _givers, value);
        }

        public CrossProjectDependencyModel SelectedGiver
        {
            get => _selectedGiver;
            set => SetProperty(ref _selectedGiver, value);
        }

        public ObservableCollection<CrossProjectDependencyModel> Receivers
        {
            get => _receivers;
            set => SetProperty(ref _receivers, value);
        }

        public CrossProjectDependencyModel SelectedReceiver
        {
            get => _selectedReceiver;
            set => SetProperty(ref _selectedReceiver, value);
        }

        public IMultiProjectHandoffGeneral HandoffGeneral
        {
            get => _handoffGeneral;
            set => SetProperty(ref _handoffGeneral, value);
        }

        public ObservableCollection<IMSPField> HandoffCodeFields
        {
            get => _handoffCodeFields;
            set => SetProperty(ref _handoffCodeFields, value);
        }

        public IMSPField SelectedHandoffCodeField
        {
            get => _selectedHandoffCodeField;
            set => SetProperty(ref _selectedHandoffCodeField, value);
        }

        public ObservableCollection<IMSPField> FlagFields
        {
            get => _flagFields;
            set => SetProperty(ref _flagFields, value);
        }

        public IMSPField SelectedGiverFlagField
        {
            get => _selectedGiverFlagField;
            set => SetProperty(ref _selectedGiverFlagField, value);
        }

        public IMSPField SelectedReceiverFlagField
        {
            get => _selectedReceiverFlagField;
            set => SetProperty(ref _selectedReceiverFlagField, value);
        }

        public bool HasGivers
        {
            get => _hasGivers;
            set => SetProperty(ref _hasGivers, value);
        }

        public bool HasReceivers
        {
            get => _hasReceivers;
            set => SetProperty(ref _hasReceivers, value);
        }

        public bool HasAnyHandoffs
        {
            get => _hasAnyHandoffs;
            set => SetProperty(ref _hasAnyHandoffs, value);
        }

        public string MissingGiversMessage
        {
            get => _missingGiversMessage;
            set => SetProperty(ref _missingGiversMessage, value);
        }

        public string MissingReceiversMessage
        {
            get => _missingReceiversMessage;
            set => SetProperty(ref _missingReceiversMessage, value);
        }

        public bool IsLoadingHandoffs
        {
            get => _isLoadingHandoffs;
            set => SetProperty(ref _isLoadingHandoffs, value);
        }

        #endregion // Public Properties

        #region Private Methods

        /// <summary>
        /// Fills the pickers with the text and flag task fields. Each saved option is matched by
        /// FieldConstant, and FirstOrDefault leaves a selection null when the stored constant is
        /// not among the listed fields.
        /// </summary>
        private void PopulateFields()
        {
            HandoffCodeFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            FlagFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask));
            SelectedHandoffCodeField = HandoffCodeFields.Where(f => f.FieldConstant == HandoffGeneral.BaseOptions.HandoffCodeField).FirstOrDefault();
            SelectedGiverFlagField = FlagFields.Where(f => f.FieldConstant == HandoffGeneral.BaseOptions.GiverFlagField).FirstOrDefault();
            SelectedReceiverFlagField = FlagFields.Where(f => f.FieldConstant == HandoffGeneral.BaseOptions.ReceiverFlagField).FirstOrDefault();
        }

        #endregion // Private Methods

        #region Commands

        public DelegateCommand<string> RefreshHandoffsCommand
        {
            get
            {
                return _refreshHandoffsCommand ?? (_refreshHandoffsCommand = new DelegateCommand<string>(
                        ExecuteRefreshHandoffsCommand, CanExecuteRefreshHandoffsCommand));
            }
        }

        /// <summary>
        /// Runs synchronously. The parameter picks which lists are rebuilt, and the flag block
        /// after the switch is worked out again from the current contents of both lists.
        /// </summary>
        private void ExecuteRefreshHandoffsCommand(string parameter)
        {
            IsBusy = true;
            IsLoadingHandoffs = true;
            HandoffGetType handoffGetType = GetHandoffTypeFromString(parameter);
            var models = new List<CrossProjectDependencyModel>();
            switch(handoffGetType)
            {
                case HandoffGetType.Givers:
                    // The flags and message for the list being rebuilt are cleared first, so the
                    // view drops the old state while loading.
                    HasGivers = false;
                    MissingGiversMessage = string.Empty;
                    models = CrossProjectDependencyModel.FromCrossProjectDependencies(HandoffGeneral.GetGivers(_mspHelper.Application.ActiveProject, true), _mph);
                    Givers = new ObservableCollection<CrossProjectDependencyModel>(models);
                    break;
                case HandoffGetType.Receivers:
                    HasReceivers = false;
                    MissingReceiversMessage = string.Empty;
                    models = CrossProjectDependencyModel.FromCrossProjectDependencies(HandoffGeneral.GetReceivers(_mspHelper.Application.ActiveProject, true), _mph);
                    Receivers = new ObservableCollection<CrossProjectDependencyModel>(models);
                    break;
                case HandoffGetType.All:
                    HasGivers = false;
                    MissingGiversMessage = string.Empty;
                    HasReceivers = false;
                    MissingReceiversMessage = string.Empty;
                    models = CrossProjectDependencyModel.FromCrossProjectDependencies(HandoffGeneral.GetAllHandoffs(_mspHelper.Application.ActiveProject, true), _mph);
                    // One query is split by each model's Giver and Receiver flags, so a model with
                    // both set shows in both lists, and one with neither shows in neither.
                    Givers = new ObservableCollection<CrossProjectDependencyModel>(models.Where(h => h.Giver));
                    Receivers = new ObservableCollection<CrossProjectDependencyModel>(models.Where(h => h.Receiver));
                    break;
            }

            // A single-list refresh leaves the other list and its flag unchanged. For example, if
            // a givers refresh finds 0 while 3 receivers remain from before, HasGivers becomes
            // false, but HasAnyHandoffs ends true through the receiver branch.
            if(Givers.Count > 0)
            {
                HasAnyHandoffs = true;
                HasGivers = true;
            }
            else
            {
                HasGivers = false;
                if(!HasReceivers)
                {
                    HasAnyHandoffs = false;
                }
                // The "No … were found" message is set only for a single-list refresh; after an
                // "All" refresh an empty list keeps the empty message set above.
                if (handoffGetType == HandoffGetType.Givers)
                {
                    MissingGiversMessage = GetMissingHandoffsMessage(HandoffType.Giver);
                }
            }

            // Runs after the giver block, so HasGivers here already reflects the current Givers
            // count when deciding whether HasAnyHandoffs drops to false.
            if (Receivers.Count > 0)
            {
                HasAnyHandoffs = true;
                HasReceivers = true;
            }
            else
            {
                HasReceivers = false;
                if (!HasGivers)
                {
                    HasAnyHandoffs = false;
                }
                if (handoffGetType == HandoffGetType.Receivers)
                {
                    MissingReceiversMessage = GetMissingHandoffsMessage(HandoffType.Receiver);
                }
            }
            // Clearing IsBusy last re-enables the commands that observe it.
            IsLoadingHandoffs = false;
            IsBusy = false;
        }

        private bool CanExecuteRefreshHandoffsCommand(string parameter)
        {
            return !IsBusy;
        }

        public DelegateCommand<string> FilterForHandoffsCommand
        {
            get
            {
                return _filterForHandoffsCommand ?? (_filterForHandoffsCommand = new DelegateCommand<string>(
                        ExecuteFilterForHandoffsCommand, CanExecuteFilterForHandoffsCommand));
            }
        }

        /// <summary>
        /// Gathers the task of each listed handoff and passes the list to the project view filter.
        /// With "All", giver tasks come first and then receiver tasks, so a task in both lists
        /// appears twice.
        /// </summary>
        private void ExecuteFilterForHandoffsCommand(string parameter)
        {
            HandoffGetType handoffGetType = GetHandoffTypeFromString(parameter);
            var tasks = new List<Microsoft.Office.Interop.MSProject.Task>();
            switch (handoffGetType)
            {
                case HandoffGetType.Givers:
                    tasks = Givers.Select(h => h.Task).ToList();
                    break;
                case HandoffGetType.Receivers:
                    tasks = Receivers.Select(h => h.Task).ToList();
                    break;
                case HandoffGetType.All:
                    tasks = Givers.Select(h => h.Task).ToList();
                    tasks.AddRange(Receivers.Select(h => h.Task).ToList());
                    break;
            }
            // The filter works only from the lists already loaded; it does not query handoffs
            // again, so an unrefreshed list adds no tasks.
            MSPViewUtilities.FilterForTaskList(tasks, true, _mph);
        }

        private bool CanExecuteFilterForHandoffsCommand(string parameter)
        {
            return !IsBusy;
        }

        public DelegateCommand<MouseEventArgs> DoubleClickGoToCommand
        {
            get
            {
                return _doubleClickGoToCommand ?? (_doubleClickGoToCommand = new DelegateCommand<MouseEventArgs>(
                        ExecuteDoubleClickGoToCommand, CanExecuteDoubleClickGoToCommand));
            }
        }

        /// <summary>
        /// Picks the grid from the event source's name. Any name that contains "giver" in any
        /// letter case uses SelectedGiver, and every other name uses SelectedReceiver. It navigates
        /// only when a row is selected and CanGotoTask allows it.
        /// </summary>
        private void ExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            Microsoft.Office.Interop.MSProject.Task tsk = null;
            var dg = parameter.Source as System.Windows.FrameworkElement;
            if(dg.Name.ToLower().Contains("giver"))
            {
                if(SelectedGiver != null)
                {
                    tsk = SelectedGiver.Task;
                }
            }
            else
            {
                if (SelectedReceiver != null)
                {
                    tsk = SelectedReceiver.Task;
                }
            }
            if(CanGotoTask(parameter) && tsk != null)
            {
                GoToTask(tsk);
            }
        }

        /// <summary>
        /// Always enabled, even while IsBusy is set, unlike the other commands.
        /// </summary>
        private bool CanExecuteDoubleClickGoToCommand(MouseEventArgs parameter)
        {
            return true;
        }

        public DelegateCommand<string> ExportHandoffsToExcelCommand
        {
            get
            {
                return _exportHandoffsToExcelCommand ?? (_exportHandoffsToExcelCommand = new DelegateCommand<string>(
                        ExecuteExportHandoffsToExcelCommand, CanExecuteExportHandoffsToExcelCommand));
            }
        }

        /// <summary>
        /// Each dictionary key is the option name plus "s" (a GiverName of "Giver" gives "Givers"),
        /// paired with the matching list as loaded at that moment.
        /// </summary>
        private void ExecuteExportHandoffsToExcelCommand(string parameter)
        {
            var handoffGetType = GetHandoffTypeFromString(parameter);
            var dict = new Dictionary<string, IEnumerable<object>>();
            switch(handoffGetType)
            {
                case HandoffGetType.Givers:
                    dict.Add($"{HandoffGeneral.BaseOptions.GiverName}s", Givers);
                    break;
                case HandoffGetType.Receivers:
                    dict.Add($"{HandoffGeneral.BaseOptions.ReceiverName}s", Receivers);
                    break;
                case HandoffGetType.All:
                    dict.Add($"{HandoffGeneral.BaseOptions.GiverName}s", Givers);
                    dict.Add($"{HandoffGeneral.BaseOptions.ReceiverName}s", Receivers);
                    break;
            }
            // Date and time parts are written without zero padding, so month 1 and day 12 give
            // "112", the same digits as month 11 and day 2. Hour 9 with minute 5 gives "_95".
            string fileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()} Handoff Info {DateTime.Now.Year}{DateTime.Now.Month}{DateTime.Now.Day}_" +
                $"{DateTime.Now.Hour}{DateTime.Now.Minute}";
            ExportDataToExcel(dict, fileName);
        }

        private bool CanExecuteExportHandoffsToExcelCommand(string parameter)
        {
            return !IsBusy;
        }

        public DelegateCommand OpenHandoffSettingsCommand
        {
            get
            {
                return _openHandoffSettingsCommand ?? (_openHandoffSettingsCommand = new DelegateCommand(
                        ExecuteOpenHandoffSettingsCommand, CanExecuteOpenHandoffSettingsCommand));
            }
        }

        /// <summary>
        /// Opens the shared multi-project settings dialog centered, with no parameters, and
        /// OnHandoffSettingsClosed runs when it closes.
        /// </summary>
        private void ExecuteOpenHandoffSettingsCommand()
        {
            ViewHelper.ShowDialogWindowCenter("MultiProjectToolsCommonSettings", 
                null, OnHandoffSettingsClosed, true);
        }

        private bool CanExecuteOpenHandoffSettingsCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Names from the handoff options may have changed in settings, so both messages are built
        /// again. A placeholder that contains "Click" is rewritten with the new name. Any other
        /// message is recomputed from the list counts, which gives an empty string when the list
        /// holds items.
        /// </summary>
        private void OnHandoffSettingsClosed(IDialogResult obj)
        {
            if(MissingGiversMessage.Contains("Click"))
            {
                MissingGiversMessage = $"Click the refresh button to load {HandoffGeneral.BaseOptions.GiverName} data...";
            }
            else
            {
                MissingGiversMessage = GetMissingHandoffsMessage(HandoffType.Giver);
            }
            if (MissingReceiversMessage.Contains("Click"))
            {
                MissingReceiversMessage = $"Click the refresh button to load {HandoffGeneral.BaseOptions.ReceiverName} data...";
            }
            else
            {
                MissingReceiversMessage = GetMissingHandoffsMessage(HandoffType.Receiver);
            }
        }

        #endregion // Commands

        #region Private Methods

        /// <summary>
        /// Builds the empty-list message for one handoff type from its current list count. With a
        /// ReceiverName of "Receiver" and no receivers, it returns "No Receivers were found. Please
        /// check your handoff settings and try again."; with receivers loaded it returns an empty
        /// string.
        /// </summary>
        private string GetMissingHandoffsMessage(HandoffType type)
        {
            var sb = new StringBuilder();
            string themissing = string.Empty;
            bool hasany = false;
            if (type == HandoffType.Giver)
            {
                themissing = HandoffGeneral.BaseOptions.GiverName.ToString();
                hasany = (Givers.Count > 0);
            }
            if (type == HandoffType.Receiver)
            {
                themissing = HandoffGeneral.BaseOptions.ReceiverName.ToString();
                hasany = (Receivers.Count > 0);
            }
            if (!hasany)
            {
                sb.Append($"No {themissing}s were found. Please check your handoff settings and try again.");
                return sb.ToString();
            }
            return "";
        }

        /// <summary>
        /// Matches the exact, case-sensitive strings "Givers", "Receivers" and "All". A null or any
        /// other string falls back to All, so a command bound without a parameter acts on both
        /// lists.
        /// </summary>
        private HandoffGetType GetHandoffTypeFromString(string parameter)
        {
            HandoffGetType handoffGetType = HandoffGetType.All;
            if(parameter == "Givers")
            {
                handoffGetType = HandoffGetType.Givers;
            }
            if(parameter == "Receivers")
            {
                handoffGetType = HandoffGetType.Receivers;
            }
            if(parameter == "All")
            {
                handoffGetType = HandoffGetType.All;
            }
            return handoffGetType;
        }

        #endregion // Private Methods

        #region Dialog Aware

        public event Action<IDialogResult> RequestClose;

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            return;
        }

        /// <summary>
        /// Refreshes the helper's custom field data each time the dialog opens; the picker lists
        /// were filled in the constructor and are not rebuilt here.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
        }

        #endregion // Dialog Aware
    }
}
