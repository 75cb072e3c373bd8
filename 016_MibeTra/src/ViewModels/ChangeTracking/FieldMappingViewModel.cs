/*
 * Dialog view model for picking a source field and a target field to map between. When the dialog
 * opens, both drop-down lists are filled from the "Fields" parameter, and that full set is kept in
 * _fields. Choosing a field on either side rebuilds the other side's list from _fields, keeping
 * only fields of the same data type and dropping the chosen field itself. Adding requires both
 * choices and closes the dialog with OK, passing both fields as result parameters; cancelling
 * closes with Cancel and no parameters.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Mvvm;
using Prism.Services.Dialogs;
using DialogResult = Prism.Services.Dialogs.DialogResult;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class FieldMappingViewModel : CyraVik.Common.Forms.ViewModels.CommonViewModelBase,  IDialogAware
        {
            public FieldMappingViewModel()
            {
                Title = "Add Field Mapping Record";
                // Listening to its own PropertyChanged lets the SetProperty calls in the two
                // selection setters trigger the list filtering below.
                this.PropertyChanged += FieldMappingViewModel_PropertyChanged;
            }

            private void FieldMappingViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
            {

                if (e.PropertyName == nameof(MapFromField))
                {
                    IMSPField field = MapFromField;
                    // Assignment fields are told apart by AssignmentFieldConstant and other fields
                    // by FieldConstant. Choosing a field with some DataType leaves only the other
                    // fields that share that DataType.
                    if(field is MSPAssignmentField aFeild)
                    {

                        var filteredFields = _fields.Where(f => f.DataType == MapFromField.DataType &&((f as MSPAssignmentField).AssignmentFieldConstant != aFeild.AssignmentFieldConstant)).ToList();
                        // Only the opposite list is replaced and no selection changes, so this
                        // assignment matches neither branch and the filtering does not loop back.
                        MapToFields = new ObservableCollection<IMSPField>(filteredFields);

                    }
                    else
                    {
                        var filteredFields = _fields.Where(f => f.DataType == MapFromField.DataType && f.FieldConstant != MapFromField.FieldConstant).ToList();
                        MapToFields = new ObservableCollection<IMSPField>(filteredFields);
                    }


                }
                // This mirrors the branch above: a target choice narrows the source list.
                if (e.PropertyName == nameof(MapToField))
                {
                    IMSPField field = MapToField;
                    if(field is MSPAssignmentField aFeild)
                    {

                        var filteredFields = _fields.Where(f => f.DataType == MapToField.DataType && ((f as MSPAssignmentField).AssignmentFieldConstant != aFeild.AssignmentFieldConstant)).ToList();
                        MapFromFields = new ObservableCollection<IMSPField>(filteredFields);

                    }
                    else
                    {
                        var filteredFields = _fields.Where(f => f.DataType == MapToField.DataType && f.FieldConstant != MapToField.FieldConstant).ToList();
                        MapFromFields = new ObservableCollection<IMSPField>(filteredFields);
                    }
                }

            }

            public IMSPField MapFromField { get => _mapFromField; set => SetProperty(ref _mapFromField, value); }

            public IMSPField MapToField { get => _mapToField; set => SetProperty(ref _mapToField, value); }

            public ObservableCollection<IMSPField> MapFromFields { get => _mapFromFields; set => SetProperty(ref _mapFromFields, value); }

            public ObservableCollection<IMSPField> MapToFields { get => _mapToFields; set => SetProperty(ref _mapToFields, value); }

            #region DelegateCommands
            private DelegateCommand _addRecordCommand;
            public DelegateCommand AddRecordCommand =>
                _addRecordCommand ?? (_addRecordCommand = new DelegateCommand(ExecuteAddRecordCommand));

            void ExecuteAddRecordCommand()
            {
                // If either selection is missing, a warning box is shown and the dialog stays
                // open.
                if (MapFromField == null || MapToField == null)
                {
                    System.Windows.Forms.MessageBox.Show("Entries in the drop down boxes cannot be blank. Please make both selections and try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // The result carries the two chosen fields under the keys MapFromField and
                // MapToField.
                DialogResult r = new DialogResult(ButtonResult.OK);

                r.Parameters.Add("MapFromField", MapFromField);
                r.Parameters.Add("MapToField", MapToField);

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

            #region IDialogAwareImplementation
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
                // Filtering always starts again from this full set, so a narrowed list is rebuilt
                // from every field whenever the other side's choice changes.
                _fields = parameters.GetValue<IEnumerable<IMSPField>>("Fields");
                MapFromFields = new ObservableCollection<IMSPField>(_fields);
                MapToFields = new ObservableCollection<IMSPField>(_fields);
            }

            #endregion
        }
}
