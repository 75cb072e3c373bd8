/*
 * Edits the default handoff settings that are stored in the active Microsoft Project project,
 * shown as a Prism dialog. The constructor loads the stored settings from the active project and
 * copies the giver and receiver names into working properties. It then fills the task text and
 * flag field lists and preselects the entries whose field constants match the stored ones. Saving
 * writes the selections and names back, persists them to the active project, publishes
 * GRNamesUpdated and shows a confirmation box. Closing raises RequestClose with a null result.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Services.Dialogs;
using TalteRo.MultiProject;

namespace MibeTra.ViewModels.MultiProject
{
    public class MultiProjectToolsCommonSettingsViewModel : MSProjectViewModelBase, IDialogAware
    {
        #region Events and Event Handlers

        /// <summary>
        /// The close command raises this with a null result, and Prism's dialog service handles it
        /// to close the dialog.
        /// </summary>
        public event Action<IDialogResult> RequestClose;
        #endregion Events and Event Handlers

        #region properties

        /// <summary>
        /// Filled from the active project in the constructor; the save command writes the edited
        /// values back into this object before persisting it.
        /// </summary>
        private IMultiProjectHandoffSettings _multiProjectBaseOptions;

        public IMultiProjectHandoffSettings MultiProjectBaseOptions
        {
            get => _multiProjectBaseOptions;
            set => SetProperty(ref _multiProjectBaseOptions, value);
        }

        /// <summary>
        /// Task text fields, listed once by PopulateFields; the handoff code field is picked from
        /// these.
        /// </summary>
        private ObservableCollection<IMSPField> _textFields = new ObservableCollection<IMSPField>();

        public ObservableCollection<IMSPField> TextFields
        {
            get => _textFields;
            set => SetProperty(ref _textFields, value);
        }

        private IMSPField _selectedGrCodeField;

        public IMSPField SelectedGRCodeField
        {
            get => _selectedGrCodeField;
            set => SetProperty(ref _selectedGrCodeField, value);
        }

        /// <summary>
        /// Task flag fields, listed once by PopulateFields; both the giver and the receiver flag
        /// are picked from this one list.
        /// </summary>
        private ObservableCollection<IMSPField> _flagFields = new ObservableCollection<IMSPField>();

        public ObservableCollection<IMSPField> FlagFields
        {
            get => _flagFields;
            set => SetProperty(ref _flagFields, value);
        }

        private IMSPField _selectedGiverFlagField;

        public IMSPField SelectedGiverFlagField
        {
            get => _selectedGiverFlagField;
            set => SetProperty(ref _selectedGiverFlagField, value);
        }

        private IMSPField _selectedReceiverFlagField;

        public IMSPField SelectedReceiverFlagField
        {
            get => _selectedReceiverFlagField;
            set => SetProperty(ref _selectedReceiverFlagField, value);
        }

        /// <summary>
        /// Working copy of the giver name, copied from the settings in the constructor and written
        /// back only by the save command.
        /// </summary>
        private GiverAlias _giverName;

        public GiverAlias GiverName
        {
            get => _giverName;
            set => SetProperty(ref _giverName, value);
        }

        private ReceiverAlias _receiverName;

        public ReceiverAlias ReceiverName
        {
            get => _receiverName;
            set => SetProperty(ref _receiverName, value);
        }

        #endregion properties
        #region Constructors

        /// <summary>
        /// InitializeProperties must run before the names are copied and the fields are populated,
        /// because both read values it loads from the active project.
        /// </summary>
        public MultiProjectToolsCommonSettingsViewModel(IMSPHelper mspHelper, IMultiProjectHandoffSettings multiProjectBaseOptions, IEventAggregator ea) : base(mspHelper)
        {
            Title = "Default Handoff Options";
            MultiProjectBaseOptions = multiProjectBaseOptions;
            _ea = ea;
            MultiProjectBaseOptions.InitializeProperties(_mspHelper.Application.ActiveProject);
            GiverName = MultiProjectBaseOptions.GiverName;
            ReceiverName = MultiProjectBaseOptions.ReceiverName;
            PopulateFields();

            
        }
        #endregion Constructors

        #region Methods
        private void PopulateFields()
        {
            List<IMSPField> fields = new List<IMSPField>();

            // Custom field information is refreshed before the lists are read.
            _mspHelper.Fields.RefreshCustomFields();
            fields = _mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask);
            // AddRange appends to the existing collection, so each call to PopulateFields adds
            // another full set of entries; only the constructor calls it.
            TextFields.AddRange(fields);
            // FirstOrDefault leaves the selection null when the stored field constant is not among
            // the task text fields. Save then keeps the stored field constant unless a field is picked.
            SelectedGRCodeField = TextFields.Where(f => f.FieldConstant == _multiProjectBaseOptions.HandoffCodeField).FirstOrDefault();

            fields = _mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask);

            FlagFields.AddRange(fields);
            // The giver and receiver are matched separately against the same list, so both can
            // resolve to the same field if they store the same constant.
            SelectedGiverFlagField = FlagFields.Where(f => f.FieldConstant == _multiProjectBaseOptions.GiverFlagField).FirstOrDefault();
            SelectedReceiverFlagField = FlagFields.Where(f => f.FieldConstant == _multiProjectBaseOptions.ReceiverFlagField).FirstOrDefault();
        }

        private DelegateCommand _saveSettingsCommand;

        /// <summary>
        /// Created on first access and reused after that.
        /// </summary>
        public DelegateCommand SaveSettingsCommand => _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand));

        private readonly IEventAggregator _ea;

        private void ExecuteSaveSettingsCommand()
        {
            // With no text field selected, the null-coalescing operator writes the stored constant
            // back to itself, so the stored field stays unchanged instead of being cleared.
            MultiProjectBaseOptions.HandoffCodeField = SelectedGRCodeField?.FieldConstant ?? MultiProjectBaseOptions.HandoffCodeField;
            MultiProjectBaseOptions.GiverFlagField = SelectedGiverFlagField?.FieldConstant ?? MultiProjectBaseOptions.GiverFlagField;
            MultiProjectBaseOptions.ReceiverFlagField = SelectedReceiverFlagField?.FieldConstant ?? MultiProjectBaseOptions.ReceiverFlagField;
            MultiProjectBaseOptions.GiverName = GiverName;
            MultiProjectBaseOptions.ReceiverName = ReceiverName;
            // All properties are assigned before SaveProperties, so the active project receives
            // the edited values; subscribers to GRNamesUpdated are told only after the save has
            // run.
            MultiProjectBaseOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<GRNamesUpdated>().Publish();
            System.Windows.Forms.MessageBox.Show("Settings have been saved.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        DelegateCommand _closeCommand;

        public DelegateCommand CloseCommand => _closeCommand ?? (_closeCommand = new DelegateCommand(ExecuteCloseCommand));

        void ExecuteCloseCommand()
        {
            RequestClose.Invoke(null);
        }

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            
        }

        /// <summary>
        /// Refreshes custom field information each time the dialog opens, but the lists filled in
        /// the constructor are not rebuilt here.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
        }
        #endregion Methods
    }
}
