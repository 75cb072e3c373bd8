/*
 * Holds a list of user-defined mappings between task or assignment custom fields in the active
 * project. At construction it picks the field kind from T. For MSPAssignmentField it builds fields
 * from the numbered assignment data fields that have a name; otherwise it refreshes the project's
 * custom fields and takes those whose entity is a task. Adding a mapping opens the "FieldMapping"
 * dialog with these fields and, on OK, appends a mapping holding the chosen from and to fields.
 * Clearing empties the list.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Utilities;
using Prism.Commands;
using Prism.Services.Dialogs;
using MibeTra.Models;
using MibeTra.Views;
using MibeTra.Views.ChangeTracking;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace MibeTra.ViewModels.ChangeTracking
{
    /// <summary>
    /// Provides a base for field mapping view models.
    /// </summary>
    /// <typeparam name="T">The type of field being mapped.</typeparam>
    public class FieldMappingPageViewModel<T> : MSProjectViewModelBase where T : class, IMSPField
    {
        public FieldMappingPageViewModel(IMSPHelper mspHelper) : base(mspHelper)
        {
            _customFields = new ObservableCollection<T>();
            _fieldMappings = new ObservableCollection<MSPFieldMapping<T>>();

            PopulateCustomFields();
        }
        /// <summary>
        /// CustomFields is replaced by a new collection at the end rather than filled in place, so
        /// bound views get a property change.
        /// </summary>
        private void PopulateCustomFields()
        {
            CustomFields.Clear();

            List<T> fields = new List<T>();

            if (typeof(T) == typeof(MSPAssignmentField))
            {
                this.FieldType = FieldType.Assignment;
                foreach (PjAssignmentField field in MSPAssignmentUtilities.GetNumberedAssignmentDataFields())
                {
                    MSPAssignmentField mspField = new MSPAssignmentField(field, _mspHelper.Application);
                    // Numbered fields with a blank name are left out, so only fields that have
                    // been given a name can be mapped.
                    if (!string.IsNullOrWhiteSpace(mspField.Name))
                    {
                        fields.Add(mspField as T);
                    }
                }

            }
            else
            {
                this.FieldType = FieldType.Task;
                // The refresh comes before CustomFields is read, so fields added to the project
                // since the last refresh are included.
                _mspHelper.Fields.RefreshCustomFields();
                fields = _mspHelper.Fields.CustomFields.Where(f => f.EntityType == MSPEntityType.Task).Select(f => f as T).ToList();
            }
            CustomFields = new ObservableCollection<T>(fields);
        }


        #region Private Backing Fields
        private FieldType _fieldType;
        private ObservableCollection<T> _customFields;
        private ObservableCollection<MSPFieldMapping<T>> _fieldMappings;
        #endregion Private Backing Fields

        #region Public Properties
     
        /// <summary>
        /// Gets the field type of the fields in this page.
        /// </summary>
        public FieldType FieldType
        {
            get { return _fieldType; }
            set { SetProperty(ref _fieldType, value); }
        }
        /// <summary>
        /// List of custom tasks, resources or assignment  fields in the active MSP project.
        /// </summary>
        public ObservableCollection<T> CustomFields
        {
            get { return _customFields; }
            set { SetProperty(ref _customFields, value); }
        }
        /// <summary>
        /// List of user-defined rules for mapping fields.
        /// </summary>
        public ObservableCollection<MSPFieldMapping<T>> FieldMappings
        {
            get { return _fieldMappings; }
            set { SetProperty(ref _fieldMappings, value); }
        }

        #endregion Public Properties


        #region Add Mapping Commands
        /// <summary>
        /// The command can run only while the page is not busy.
        /// </summary>
        public DelegateCommand AddNewFieldMappingCommand => _AddNewFieldMappingCommand ?? (_AddNewFieldMappingCommand = new DelegateCommand(ExecuteAddNewFieldMappingCommand, CanExecuteAddNewFieldMappingCommand));

        DelegateCommand _AddNewFieldMappingCommand;

        void ExecuteAddNewFieldMappingCommand()
        {
            DialogParameters parameters = new DialogParameters();
            parameters.Add("Fields", CustomFields);
            // The dialog gets the current CustomFields, and OnAddFieldMappingRecordClosed runs
            // when it closes.
            ViewHelper.ShowDialogWindowCenter("FieldMapping", parameters, OnAddFieldMappingRecordClosed);
        }

        private void OnAddFieldMappingRecordClosed(IDialogResult obj)
        {
            if (obj.Result == ButtonResult.OK)
            {

                MSPFieldMapping<T> fieldMap = new MSPFieldMapping<T>();

                // Each mapping gets its own List copy of the fields rather than sharing the
                // CustomFields collection.
                List<T> fields = CustomFields.Select(f => f).ToList();

                fieldMap.Fields = fields;
                // Both fields come from the dialog's result parameters; a result other than OK
                // adds no mapping.
                fieldMap.MapFromField = obj.Parameters.GetValue<T>("MapFromField");
                fieldMap.MapToField = obj.Parameters.GetValue<T>("MapToField");
                FieldMappings.Add(fieldMap);
            }
        }

        bool CanExecuteAddNewFieldMappingCommand()
        {
            return !this.IsBusy;
        }
        #endregion Add Mapping Commands

        #region Clear All Mapping Commands
        public DelegateCommand ClearFieldMappingListCommand => _clearFieldMappingListCommand ?? (_clearFieldMappingListCommand = new DelegateCommand(ExecuteClearFieldMappingListCommand, CanExecuteClearFieldMappingListCommand));

        DelegateCommand _clearFieldMappingListCommand;

        void ExecuteClearFieldMappingListCommand()
        {
            // Removes every mapping in place, so bindings to FieldMappings stay on the same
            // collection.
            FieldMappings.Clear();
        }

        bool CanExecuteClearFieldMappingListCommand()
        {
            return !this.IsBusy;
        }
        #endregion Clear All Mapping Commands
    }
}
