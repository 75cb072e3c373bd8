/*
 * Builds the candidate fields the user can choose to ignore (IgnorableFields) and the rows of
 * fields already chosen (IgnoredFields). The candidate list is rebuilt in the constructor and
 * whenever FieldType changes. When T is MSPAssignmentField, candidates come from the writeable
 * assignment fields; otherwise task or resource fields are gathered according to FieldType. The
 * add command opens a selection dialog that offers only unchosen candidates, and its close
 * callback appends a new row. The clear command empties the chosen rows.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Utilities;
using Prism.Commands;
using Prism.Services.Dialogs;
using MibeTra.Models;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ViewModels.ChangeTracking
{
    public class FieldsToIgnorePageViewModel<T> : MSProjectViewModelBase
        where T : class, IMSPField
    {
        private FieldType _fieldType;
        public FieldType FieldType
        {
            get { return _fieldType; }
            set { SetProperty(ref _fieldType, value); }
        }

        private ObservableCollection<T> _ignorableFields;
        public ObservableCollection<T> IgnorableFields
        {
            get { return _ignorableFields; }
            set { SetProperty(ref _ignorableFields, value); }
        }

        private ObservableCollection<IgnorableMSPField<T>> _ignoredFields;
        public ObservableCollection<IgnorableMSPField<T>> IgnoredFields
        {
            get { return _ignoredFields; }
            set { SetProperty(ref _ignoredFields, value); }
        }

        public FieldsToIgnorePageViewModel(IMSPHelper mspHelper) : base(mspHelper)
        {
            // Backing fields are set directly, so no change notification fires before the handler
            // is attached; PopulateIgnorableFields then runs with FieldType at its default value.
            _ignorableFields = new ObservableCollection<T>();
            _ignoredFields = new ObservableCollection<IgnorableMSPField<T>>();
            this.PropertyChanged += FieldsToIgnorePageViewModel_PropertyChanged;
            PopulateIgnorableFields();
        }

        private void FieldsToIgnorePageViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Matches the literal property name, so renaming FieldType means updating this string
            // too.
            if(e.PropertyName == "FieldType")
                PopulateIgnorableFields();
        }

        private void PopulateIgnorableFields()
        {
            // Clears the existing collection in place instead of replacing it, so bindings keep
            // pointing at the same IgnorableFields instance.
            IgnorableFields.Clear();
            List<T> ignorableFields = new List<T>();

            // The branch depends on the generic type, not FieldType; for assignment fields
            // FieldType is never consulted.
            if(typeof(T) == typeof(MSPAssignmentField))
            {
                var avail = MSPAssignmentUtilities.GetWriteableAssignmentFields();

                foreach (var f in avail)
                {
                    // Resource name is always left out, as is any assignment field whose
                    // constructed Name is blank.
                    if (f == PjAssignmentField.pjAssignmentResourceName)
                        continue;

                    MSPAssignmentField f2 = new MSPAssignmentField(f, _mspHelper.Application);
                    if (!string.IsNullOrWhiteSpace(f2.Name))
                        ignorableFields.Add(f2 as T);
                }                
            }
            else
            {
                // If FieldType is neither Task nor Resource, neither block below runs and the
                // candidate list ends up empty.
                PjField[] availableFields = MSPFieldHelper.GetEditableTaskFields();

                if(FieldType == FieldType.Task)
                {
                    //add custom fields
                    ignorableFields.AddRange(_mspHelper.Fields.CustomFields
                        .Where(cf => cf.EntityType == MSPEntityType.Task)
                        .Select(f => f as T).ToList());

                    //remove non-task fields
                    availableFields = availableFields
                        .Where(f => MSPFieldHelper.GetFieldEntity(f) == MSPEntityType.Task)
                        .ToArray();

                    //remove any that have already been added
                    availableFields = availableFields
                        .Except(ignorableFields.Select(f => f.FieldConstant))
                        .ToArray();                    

                    //exclude relationship, work and cost fields
                    foreach (var f in availableFields)
                    {
                        // The ten constants listed fall through to an empty break and are dropped;
                        // every other remaining task field is added through GetMSPField.
                        switch (f)
                        {
                            case PjField.pjTaskPredecessors:
                            case PjField.pjTaskSuccessors:
                            case PjField.pjTaskUniquePredecessors:
                            case PjField.pjTaskUniqueSuccessors:
                            case PjField.pjTaskWork:
                            case PjField.pjTaskActualWork:
                            case PjField.pjTaskRemainingWork:
                            case PjField.pjTaskCost:
                            case PjField.pjTaskActualCost:
                            case PjField.pjTaskRemainingCost:
                                break;
                            default:
                                ignorableFields.Add(this._mspHelper.Fields.GetMSPField(f) as T);
                                break;
                        }
                    }
                }

                if(this.FieldType == FieldType.Resource)
                {
                    //add custom fields
                    ignorableFields.AddRange(_mspHelper.Fields.CustomFields
                        .Where(cf => cf.EntityType == MSPEntityType.Resource)
                        .Select(f => f as T).ToList());

                    //remove non-resource fields
                    availableFields = availableFields
                        .Where(f => MSPFieldHelper.GetFieldEntity(f) == MSPEntityType.Resource)
                        .ToArray();

                    //remove any that have already been added
                    availableFields = availableFields
                        .Except(ignorableFields.Select(f => f.FieldConstant))
                        .ToArray();

                    //add remaining fields
                    foreach (var f in availableFields)
                    {
                        ignorableFields.Add(this._mspHelper.Fields.GetMSPField(f) as T);
                    }
                }
            }
            
            // Sorts by data type only; LINQ OrderBy is stable, so fields of the same type keep
            // their gathering order, with custom fields ahead of built-in ones.
            ignorableFields = ignorableFields.OrderBy(f => f.DataType).ToList();

            IgnorableFields.AddRange(ignorableFields);
        }

        private DelegateCommand _addNewIgnorableFieldCommand;
        /// <summary>
        /// Created once on first access; it is enabled only while IsBusy is false.
        /// </summary>
        public DelegateCommand AddNewIgnorableFieldCommand =>
            _addNewIgnorableFieldCommand ?? (_addNewIgnorableFieldCommand = new DelegateCommand(ExecuteAddNewIgnorableFieldCommand, CanExecuteAddNewIgnorableFieldCommand));

        void ExecuteAddNewIgnorableFieldCommand()
        {
            // open dialog to show a list of available fields
            DialogParameters dialogParameters = new DialogParameters();
            // Reads FieldConstant from every existing row, so each row's SelectedIgnoredField must
            // be non-null.
            var ignoredFields = this.IgnoredFields.Select(f => f.SelectedIgnoredField.FieldConstant);

            //exclude already used fields
            var availFields = this.IgnorableFields.Where(cf => !ignoredFields.Contains(cf.FieldConstant)).ToList();
            // Example: with 20 candidates with distinct constants and 3 already chosen, the dialog
            // receives 17 under the "Fields" key.
            dialogParameters.Add("Fields", availFields);
            
            // Opens the "IgnorableFieldSelection" dialog and hands OnIgnorableFieldSelectionClosed
            // in as the callback that receives the result.
            ViewHelper.ShowDialogWindowCenter("IgnorableFieldSelection", dialogParameters, OnIgnorableFieldSelectionClosed);
        }

        private void OnIgnorableFieldSelectionClosed(IDialogResult obj)
        {
            // Only an OK result carrying a non-null "SelectedField" of type T adds a row;
            // cancelling leaves IgnoredFields unchanged.
            if (obj.Result == ButtonResult.OK && obj.Parameters.GetValue<T>("SelectedField") != null)
            {
                IgnorableMSPField<T> ignorableField = new IgnorableMSPField<T>();
                var fields = IgnorableFields.Select(f => f).ToList(); //some reason need to recreate list to allow transferring to the other list
                // Each row gets its own copy of the full candidate list, not the filtered one
                // shown in the dialog, so its selection can later be changed to any candidate.
                ignorableField.Fields = new ObservableCollection<T>(fields);
                ignorableField.SelectedIgnoredField = obj.Parameters.GetValue<T>("SelectedField");

                IgnoredFields.Add(ignorableField);
            }
        }
        private bool CanExecuteAddNewIgnorableFieldCommand() { return !IsBusy; }

        private DelegateCommand _clearIgnorableFieldsCommand;
        public DelegateCommand ClearIgnorableFieldsCommand =>
            _clearIgnorableFieldsCommand ?? (_clearIgnorableFieldsCommand = new DelegateCommand(ExecuteClearIgnorableFieldsCommand, CanExecuteClearIgnorableFieldsCommand));

        void ExecuteClearIgnorableFieldsCommand()
        {
            // Removes every chosen row but leaves IgnorableFields untouched, so all candidates are
            // offered in the dialog again.
            IgnoredFields.Clear();
        }
        private bool CanExecuteClearIgnorableFieldsCommand() { return !IsBusy; }
    }
}
