/*
 * Shows a message and a list of fields in a dialog and returns the one the user picks. The caller
 * passes "Fields" and "Message" on open. Accept requires a selection and closes with OK and a
 * "SelectedField" parameter, while cancel closes with Cancel and no parameters.
 */
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.ViewModels;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace MibeTra.ViewModels.Universal
{
    public partial class SingleFieldSelectorViewModel : CommonViewModelBase, IDialogAware
    {
        public event Action<IDialogResult> RequestClose;

        public SingleFieldSelectorViewModel()
        {
            Title = "Make a selection";
        }

        private string _message;

        public string Message
        {
            get { return _message; }
            set { SetProperty(ref _message, value); }
        }

        public ObservableCollection<IMSPField> SelectableFields
        {
            get { return _selectableFields; }
            set { SetProperty(ref _selectableFields, value); }
        }

        public IMSPField SelectedField
        {
            get { return _selectedField; }
            set { SetProperty(ref _selectedField, value); }
        }


        private DelegateCommand _acceptCommand;
        public DelegateCommand AcceptCommand =>
            _acceptCommand ?? (_acceptCommand = new DelegateCommand(ExecuteAddRecordCommand));

        /// <summary>
        /// With nothing selected, an error box is shown and the dialog stays open, because
        /// RequestClose is not raised.
        /// </summary>
        void ExecuteAddRecordCommand()
        {
            if (SelectedField == null)
            {
                MessageBox.Show("You must select a field to continue.",
                    "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Fully qualified because System.Windows.Forms also defines a DialogResult type, which
            // would make the short name ambiguous.
            var result = new Prism.Services.Dialogs.DialogResult(ButtonResult.OK);
            result.Parameters.Add("SelectedField", SelectedField);
            RequestClose?.Invoke(result);
        }

        private DelegateCommand _cancelCommand;
        public DelegateCommand CancelCommand =>
            _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand));

        private void ExecuteCancelCommand()
        {
            var result = new Prism.Services.Dialogs.DialogResult(ButtonResult.Cancel);
            RequestClose?.Invoke(result);
        }




        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // A null "Fields" value makes the ObservableCollection constructor throw
            // ArgumentNullException. The sequence is copied, so later changes to the caller's
            // source do not appear in the list.
            var fields =  parameters.GetValue<IEnumerable<IMSPField>>("Fields");

            SelectableFields = new ObservableCollection<IMSPField>(fields);

            Message = parameters.GetValue<string>("Message");

        }
    }
}
