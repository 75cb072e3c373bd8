/*
 * Lets a user pick which Project task and resource fields a schedule sanitizer should clear and
 * which it should keep. Every candidate field is loaded into AllItems. The current data type and
 * entity type then select a subset, which is split into ItemsToClear and ItemsToSave by checking
 * each field constant against the sanitizer settings' FieldsToSanitize array. Each command moves
 * fields between the two collections and writes a rebuilt FieldsToSanitize array back to the
 * settings, so the lists and the settings stay in step. Window activation and enterprise field
 * changes reload and re-split the lists.
 */
using Exception = System.Exception;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Office.Interop.MSProject;
using Prism.Commands;
using Prism.Events;
using TalteRo.Sanitization;
using CyraVik.Common.Events;
using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace MibeTra.ViewModels
{
    public partial class SanitizerFieldSelectorViewModel : MSProjectViewModelBase, IHasEvents, IDisposable
    {
        #region Variables

        /// <summary>
        /// Master list of every candidate field, of all data and entity types. It is cleared and
        /// refilled in place by LoadAllFields, not replaced.
        /// </summary>
        private List<IMSPField> _allItems = new List<IMSPField>();
        /// <summary>
        /// Fields of the current type that are not marked for sanitizing. This collection is
        /// swapped for a new instance whenever the view is rebuilt or reordered.
        /// </summary>
        private ObservableCollection<IMSPField> _itemsToSave =
            new ObservableCollection<IMSPField>();
        /// <summary>
        /// Fields of the current type whose constants are in FieldsToSanitize.
        /// </summary>
        private ObservableCollection<IMSPField> _itemsToClear =
            new ObservableCollection<IMSPField>();

        #endregion

        #region Properties

        public List<IMSPField> AllItems
        {
            get => _allItems;
            set => SetProperty(ref _allItems, value);
        }

        public ObservableCollection<IMSPField> ItemsToSave
        {
            get => _itemsToSave;
            set => SetProperty(ref _itemsToSave, value);
        }

        public ObservableCollection<IMSPField> ItemsToClear
        {
            get => _itemsToClear;
            set => SetProperty(ref _itemsToClear, value);
        }

        #endregion

        #region Constructor

        /// <summary>
        /// The services are stored before LoadAllFields and ChangeFieldsList run, because the split
        /// reads the sanitizer settings. The view starts on task text fields. Events are hooked
        /// last, once the lists exist.
        /// </summary>
        public SanitizerFieldSelectorViewModel(IEventAggregator eventAggregator,
            IScheduleSanitizer scheduleSanitizer, IMSPHelper mspHelper) : base(mspHelper)
        {
            _eventAggregator = eventAggregator;
            _scheduleSanitizer = scheduleSanitizer;

            LoadAllFields();

            _mspFieldType = MSPFieldDataType.Text;
            _pjFieldType = PjFieldType.pjTask;

            ChangeFieldsList();

            HookupEvents();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Custom fields are refreshed before the reload, so GetMSPFields sees their updated state
        /// when the field list is rebuilt.
        /// </summary>
        private void _projEvents_WindowActivate(Window activatedWindow)
        {
            _mspHelper.Fields.RefreshCustomFields();
            LoadAllFields();
            ChangeFieldsList();
        }

        private void _projServerHelper_EnterpriseFieldsChanged(object sender, EventArgs e)
        {
            LoadAllFields();
            ChangeFieldsList();
        }

        /// <summary>
        /// Clears the list and rebuilds it from the helper's per-type queries plus single fields
        /// fetched by constant. The same list instance is kept, so anything holding AllItems sees
        /// the new contents.
        /// </summary>
        private void LoadAllFields()
        {
            AllItems.Clear();

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Start,
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Start,
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, 
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, 
                PjFieldType.pjResource));

            // Cost and Finish fields are loaded for both tasks and resources.
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Cost, 
                PjFieldType.pjTask));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, 
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, 
                PjFieldType.pjResource));

            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Cost, 
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Cost, 
                PjFieldType.pjResource));

            //Outline Codes
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.OutlineCode, 
                PjFieldType.pjTask));
            AllItems.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.OutlineCode, 
                PjFieldType.pjResource));
            

            //Contact isn't in OutCode type so adding it separately
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskContact));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskNotes));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskPhysicalPercentComplete));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceNotes));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceInitials));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceGroup));
            AllItems.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceCode));
        }

        private void ChangeMSPFieldType(MSPFieldDataType mspFieldType)
        {
            _mspFieldType = mspFieldType;
            ChangeFieldsList();
        }

        private void ChangePjFieldType(PjFieldType pjFieldType)
        {
            _pjFieldType = pjFieldType; 
            ChangeFieldsList();
        }

        /// <summary>
        /// Filters AllItems to the current data type and entity type, comparing the two enums by
        /// their integer values. Fields whose FieldConstant is in FieldsToSanitize become
        /// ItemsToClear. ItemsToSave is every other field in the subset, matched by Name rather
        /// than by constant. For example, if Text1's constant is in the settings, Text1 goes to
        /// ItemsToClear and no field named Text1 appears in ItemsToSave. Both collections are
        /// replaced, so the property setters raise change notifications.
        /// </summary>
        private void ChangeFieldsList()
        {
            List<IMSPField> fieldsToSave = new List<IMSPField>();
            List<IMSPField> fieldsToClear = new List<IMSPField>();

            List<IMSPField> allFields = AllItems.Where(f => f.DataType == _mspFieldType && (int)f.EntityType == (int)_pjFieldType).ToList();

            fieldsToClear = allFields.Where(f => 
                _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.Contains(f.FieldConstant)).ToList();

            List<string> fieldsToClearBaseNames = fieldsToClear.Select(f => f.Name).ToList();

            fieldsToSave = allFields.Where(f => 
                    false == fieldsToClearBaseNames.Contains(f.Name)).ToList();

            ItemsToSave = new ObservableCollection<IMSPField>(fieldsToSave);
            ItemsToClear = new ObservableCollection<IMSPField>(fieldsToClear);
        }

        /// <summary>
        /// Calls Refresh on every loaded field with the Project application object.
        /// </summary>
        private void RefreshFieldCustomNames()
        {
            foreach (IMSPField mspField in AllItems)
            {
                mspField.Refresh(_mspHelper.Application);
            }
        }

        /// <summary>
        /// Does nothing when delete is false. Otherwise it adds each resource field constant not
        /// already in FieldsToSanitize. Only resource fields of the current data type are shown in
        /// ItemsToClear, and ItemsToSave is emptied.
        /// </summary>
        private void SetAllResourceFieldsToBeCleared(bool delete)
        {
            if (delete)
            {
                var allFieldsToClear = 
                    _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.ToList();

                var resourceFields = 
                    AllItems.Where(f => f.EntityType == MSPEntityType.Resource).ToList();

                foreach (IMSPField resourceField in resourceFields)
                {
                    if (false == allFieldsToClear.Contains(resourceField.FieldConstant))
                        allFieldsToClear.Add(resourceField.FieldConstant);
                }

                resourceFields = resourceFields.Where(f => f.DataType == _mspFieldType).ToList();

                ItemsToSave.Clear();
                ItemsToClear = new ObservableCollection<IMSPField>(resourceFields);
                _scheduleSanitizer.SanitizerSettings.FieldsToSanitize = allFieldsToClear.ToArray();
            }
        }

        #endregion

        #region Commands

        #region AddToFieldsToClearCommand

        private DelegateCommand<object> _addToFieldsToClearCommand;

        /// <summary>
        /// Created lazily on first access and then reused. Its can-execute check always returns
        /// true.
        /// </summary>
        public DelegateCommand<object> AddToFieldsToClearCommand =>
            _addToFieldsToClearCommand ?? (_addToFieldsToClearCommand = 
                new DelegateCommand<object>(ExecuteAddToFieldsToClearCommand, CanExecuteAddToFieldsToClearCommand));

        /// <summary>
        /// Expects the selected items as an IList and returns silently for anything else. Each
        /// element is cast to IMSPField, so a non-field element throws while the items are
        /// enumerated.
        /// </summary>
        private void ExecuteAddToFieldsToClearCommand(object parameter)
        {
            if (parameter is IList items == false) return;

            var mspFields = items.Cast<IMSPField>();
            // ToList makes a copy of the settings array, so the copy must be assigned back at the
            // end for the change to take effect.
            var allFieldsToClear = _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.ToList();

            if (mspFields != null)
            {
                // ToList copies the items before the loop, so removing them from ItemsToSave does
                // not disturb the sequence being walked.
                mspFields.ToList().ForEach(x =>
                {
                    ItemsToClear.Add(x);
                    allFieldsToClear.Add(x.FieldConstant);
                    ItemsToSave.Remove(x);
                });

                _scheduleSanitizer.SanitizerSettings.FieldsToSanitize = allFieldsToClear.ToArray();
            }
        }

        private bool CanExecuteAddToFieldsToClearCommand(object parameter) => true;

        #endregion

        #region AddAllToFieldsToClearCommand

        private DelegateCommand _addAllToFieldsToClearCommand;

        public DelegateCommand AddAllToFieldsToClearCommand =>
            _addAllToFieldsToClearCommand ?? (_addAllToFieldsToClearCommand = 
                new DelegateCommand(ExecuteAddAllToFieldsToClearCommand, CanExecuteAddAllToFieldsToClearCommand));

        /// <summary>
        /// Moves every field currently in ItemsToSave to ItemsToClear. The constants are read
        /// before ItemsToSave is cleared, because clearing it first would leave none to add.
        /// </summary>
        private void ExecuteAddAllToFieldsToClearCommand()
        {
            var allFieldsToClear = _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.ToList();

            ItemsToClear.AddRange(ItemsToSave);

            allFieldsToClear.AddRange(ItemsToSave.Select(f => f.FieldConstant));

            ItemsToSave.Clear();

            _scheduleSanitizer.SanitizerSettings.FieldsToSanitize = allFieldsToClear.ToArray();
        }

        private bool CanExecuteAddAllToFieldsToClearCommand() => true;

        #endregion

        #region RemoveFromFieldsToClearCommand

        private DelegateCommand<object> _removeFromFieldsToClearCommand;

        public DelegateCommand<object> RemoveFromFieldsToClearCommand =>
            _removeFromFieldsToClearCommand ?? (_removeFromFieldsToClearCommand = 
                new DelegateCommand<object>(ExecuteRemoveFromFieldsToClearCommand, CanExecuteRemoveFromFieldsToClearCommand));

        /// <summary>
        /// Reverses AddToFieldsToClear for the selected items. List.Remove deletes only the first
        /// matching constant from the settings copy. ItemsToSave is reordered afterwards.
        /// </summary>
        private void ExecuteRemoveFromFieldsToClearCommand(object parameter)
        {
            if (parameter is IList items == false) return;

            var mspFields = items.Cast<IMSPField>();

            if (mspFields != null)
            {
                var allFieldsToClear = _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.ToList();

                mspFields.ToList().ForEach(x =>
                {
                    ItemsToSave.Add(x);
                    allFieldsToClear.Remove(x.FieldConstant);
                    ItemsToClear.Remove(x);
                });

                _scheduleSanitizer.SanitizerSettings.FieldsToSanitize = allFieldsToClear.ToArray();
            }

            OrderItemsToSave();
        }

        /// <summary>
        /// Sorts ItemsToSave by the first run of digits in each field name, as an integer. "Text2"
        /// parses to 2 and "Text10" to 10, so Text2 comes before Text10, where a string sort would
        /// put it after. Date fields are left unsorted.
        /// </summary>
        private void OrderItemsToSave()
        {
            if (_mspFieldType != MSPFieldDataType.Date)
            {
                try
                {
                    // OrderBy is lazy, so the parse runs while the new collection is being filled,
                    // inside the try. A name with no digits gives an empty match, int.Parse
                    // throws, and the current order is kept.
                    ItemsToSave = new ObservableCollection<IMSPField>(ItemsToSave.OrderBy(f =>
                        int.Parse(Regex.Match(f.Name, @"\d+").Value)));
                }
                catch (Exception)
                {
                    //Handle build in fields, ignore ordering
                }
            }
        }

        private bool CanExecuteRemoveFromFieldsToClearCommand(object parameter) => true;

        #endregion

        #region ClearFieldsToClearCommand

        private DelegateCommand _clearFieldsToClearCommand;

        public DelegateCommand ClearFieldsToClearCommand =>
            _clearFieldsToClearCommand ?? (_clearFieldsToClearCommand = 
                new DelegateCommand(ExecuteClearFieldsToClearCommand, CanExecuteClearFieldsToClearCommand));

        /// <summary>
        /// Moves all of ItemsToClear back to ItemsToSave and drops their constants from the
        /// settings. ItemsToClear is emptied only after the loop has read every constant, otherwise
        /// nothing would be removed.
        /// </summary>
        private void ExecuteClearFieldsToClearCommand()
        {
            ItemsToSave.AddRange(ItemsToClear);

            // Ordering may replace the ItemsToSave instance, which does not affect ItemsToClear.
            OrderItemsToSave();

            var allFieldsToClear = _scheduleSanitizer.SanitizerSettings.FieldsToSanitize.ToList();

            foreach (IMSPField field in ItemsToClear)
            {
                allFieldsToClear.Remove(field.FieldConstant);
            }

            _scheduleSanitizer.SanitizerSettings.FieldsToSanitize = allFieldsToClear.ToArray();
            ItemsToClear.Clear();
        }

        private bool CanExecuteClearFieldsToClearCommand() => true;

        #endregion

        #region IDisposable Support

        /// <summary>
        /// Detaches the event handlers, so the reload handlers stop running once the view model is
        /// disposed.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
        }

        #endregion
        #endregion
    }
}
