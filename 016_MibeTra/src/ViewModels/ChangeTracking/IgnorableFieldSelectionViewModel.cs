/*
 * Dialog view model for choosing one field to ignore. OnDialogOpened copies the "Fields" parameter
 * into the bound list. The add command closes the dialog with OK and puts SelectedField in the
 * result under the key SelectedField, while cancel closes with Cancel and no parameters. The
 * helper is passed straight to the MSProjectViewModelBase constructor.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using MSProjectUtilities;
using MSProjectUtilities.Fields;

using Prism.Commands;
using Prism.Mvvm;
using Prism.Services.Dialogs;


namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class IgnorableFieldSelectionViewModel : MSProjectViewModelBase, IDialogAware
        {
            public IgnorableFieldSelectionViewModel(IMSPHelper mspHelper) : base(mspHelper)            {

                // An empty list gives bindings a collection before OnDialogOpened replaces it with
                // the passed fields.
                _fields = new ObservableCollection<IMSPField>();
                Title = "Select Field to Ignore";
            }


            public ObservableCollection<IMSPField> Fields { get => _fields; set => SetProperty(ref _fields, value); }

            public IMSPField SelectedField { get => _selectedField; set => SetProperty(ref _selectedField, value); }

            #region Delegate Commands
            private DelegateCommand _addRecordCommand;
            public DelegateCommand AddRecordCommand =>
                _addRecordCommand ?? (_addRecordCommand = new DelegateCommand(ExecuteAddRecordCommand));

            void ExecuteAddRecordCommand()
            {
                DialogResult r = new DialogResult(ButtonResult.OK);

                // SelectedField goes in as it stands, which is null when nothing was chosen.
                r.Parameters.Add("SelectedField", SelectedField);

                RequestClose?.Invoke(r);
            }

            private DelegateCommand _cancelCommand;
            public DelegateCommand CancelCommand =>
                _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand));

            void ExecuteCancelCommand()
            {
                DialogResult r = new DialogResult(ButtonResult.Cancel);

                RequestClose?.Invoke(r);
            }

            #endregion

            #region IDialogAware implementation
            public event System.Action<IDialogResult> RequestClose;

            public bool CanCloseDialog()
            {
                return true;
            }

            public void OnDialogClosed()
            {

            }

            public void OnDialogOpened(IDialogParameters parameters)
            {
                // ToList enumerates the passed sequence once, and the dialog list holds that
                // snapshot.
                List<IMSPField> fields = parameters.GetValue<IEnumerable<IMSPField>>("Fields").ToList();
                Fields = new ObservableCollection<IMSPField>(fields);
            }

            #endregion
        }
}
