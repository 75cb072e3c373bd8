/*
 * Backs the dialog that edits the shared date-picker settings: which task field supplies dates
 * when the picker follows the Project selection, and whether free-form typing is allowed. The
 * constructor builds the candidate field list and subscribes to enterprise field changes.
 * OnDialogOpened then takes the settings object from the "Settings" parameter and preselects the
 * saved field. OK writes the choices straight into that same settings object, so the caller sees
 * them without any dialog result, while Cancel closes without touching it. OnDialogClosed removes
 * the subscription added in the constructor.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using Microsoft.Office.Interop.MSProject;

using MSProjectUtilities;
using MSProjectUtilities.Fields;

using Prism.Commands;
using Prism.Services.Dialogs;

using TalteRo.Statusing;

namespace MibeTra.ViewModels
{
    public class BRASATECDatePickerConfigViewModel : MSProjectViewModelBase, IDialogAware
    {
        /// <summary>
        /// Candidate fields shown to the user. PopulateDateFields replaces this collection as a
        /// whole rather than editing it in place.
        /// </summary>
        private ObservableCollection<IMSPField> _dateFields;
        private IMSPField _selectedDateField;
        private bool _enableFreeFormDateEntry;
        /// <summary>
        /// Settings object supplied by the opener and held by reference, so OK mutates the caller's
        /// own instance.
        /// </summary>
        private IDatePickerFormSettings _settings;

        public event Action<IDialogResult> RequestClose;

        public ObservableCollection<IMSPField> DateFields
        {
            get { return _dateFields; }
            set
            {
                SetProperty(ref _dateFields, value, nameof(DateFields));
            }
        }

        public IMSPField SelectedDateField
        {
            get { return _selectedDateField; }
            set
            {
                SetProperty(ref _selectedDateField, value, nameof(SelectedDateField));
            }
        }

        public bool EnableFreeFormDateEntry
        {
            get { return _enableFreeFormDateEntry; }
            set
            {
                SetProperty(ref _enableFreeFormDateEntry, value, nameof(EnableFreeFormDateEntry));
            }
        }

        public BRASATECDatePickerConfigViewModel(IMSPHelper mspHelper) : base(mspHelper)
        {
            _dateFields = new ObservableCollection<IMSPField>();
            Title = "Date Picker Settings";
            PopulateDateFields();

            // Removed again in OnDialogClosed. Without that, the server helper keeps a reference
            // to this view model and keeps calling it after the dialog is gone.
            _mspHelper.ProjectServer.EnterpriseFieldsChanged += ServerHelper_EnterpriseFieldsChanged;
        }

        /// <summary>
        /// Rebuilding the list creates new field instances, so the old SelectedDateField is no
        /// longer among them. The selection is looked up again by field constant in the new list.
        /// </summary>
        private void ServerHelper_EnterpriseFieldsChanged(object sender, EventArgs e)
        {
            PopulateDateFields();
            SelectedDateField = _dateFields.Where(f => f.FieldConstant == _settings.InitialDateField).FirstOrDefault();
        }

        /// <summary>
        /// Builds the list in a fixed order: Start, custom date fields, Early/Late Start, custom
        /// start fields, Finish, custom finish fields, Early/Late Finish, then custom text and
        /// number fields. Assigning a new collection through DateFields raises a change
        /// notification, so bound views pick up the rebuilt list.
        /// </summary>
        private void PopulateDateFields()
        {
            var fields = new List<IMSPField>();
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskStart));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, PjFieldType.pjTask));
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskEarlyStart));
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskLateStart));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Start, PjFieldType.pjTask));
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskFinish));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, PjFieldType.pjTask));
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskEarlyFinish));
            fields.Add(_mspHelper.Application.GetMSPField(PjField.pjTaskLateFinish));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask));
            DateFields = new ObservableCollection<IMSPField>(fields);
        }

        #region DelegateCommands
        #region OkCommand
        private DelegateCommand _okCommand;

        public DelegateCommand OkCommand
        {
            get { return _okCommand ?? (_okCommand = new DelegateCommand(ExecuteOkCommand)); }
        }

        /// <summary>
        /// SelectedDateField can be null if the saved field constant is not in the list; the saved
        /// field is then kept as it is.
        /// </summary>
        private void ExecuteOkCommand()
        {
            if (SelectedDateField != null)
                _settings.InitialDateField = SelectedDateField.FieldConstant;
            _settings.EnableFreeFormDateEntry = EnableFreeFormDateEntry;

            // Passes no result; the caller reads the changes from the settings object it handed
            // in.
            RequestClose(null);
        }
        #endregion OkCommand
        #region CancelCommand
        private DelegateCommand _cancelCommand;

        public DelegateCommand CancelCommand
        {
            get { return _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand)); }
        }

        private void ExecuteCancelCommand()
        {
            // Closes without writing anything, so the settings object keeps its previous values.
            RequestClose(null);
        }

        #endregion CancelCommand
        #endregion DelegateCommands

        #region DialogAware Methods
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            _mspHelper.ProjectServer.EnterpriseFieldsChanged -= ServerHelper_EnterpriseFieldsChanged;
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            _mspHelper.Fields.RefreshCustomFields();
            _settings = parameters.GetValue<IDatePickerFormSettings>("Settings");

            // Matches by field constant because the settings store only the constant.
            // FirstOrDefault leaves the selection null when the saved field is not among the
            // candidates.
            SelectedDateField = _dateFields.Where(f => f.FieldConstant == _settings.InitialDateField).FirstOrDefault();
            EnableFreeFormDateEntry = _settings.EnableFreeFormDateEntry;
        }
        #endregion DialogAware Methods
    }
}
