/*
 * Backs a Prism dialog that edits change tracking settings of type T for the active Microsoft
 * Project file. The constructor refreshes custom fields and fills the candidate lists for the task
 * and resource tracking unique ID fields. A handler on the object's own PropertyChanged event then
 * keeps the two selected fields and the Settings object in step in both directions. Subclasses
 * supply Settings and can rebuild the two ignore-list pages from saved enum arrays with
 * PopulateIgnoredFields. Saving checks uniqueness of any non-built-in ID field, copies the ignore
 * lists into Settings, runs the subclass hook, saves, publishes a mode-specific event and may
 * close the dialog with Settings as a result parameter.
 */
using FontAwesome.WPF;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Utilities;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Events;
using MibeTra.Models;
using MibeTra.Views;
using MibeTra.Views.ChangeTracking;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Forms;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Documents;
using WF = System.Windows.Forms;

namespace MibeTra.ViewModels.ChangeTracking
{
    /// <summary>
    /// An abstract base view model for viewing and editing change tracking settings.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public abstract partial class ChangeTrackingOptionsViewModelBase<T> : MSProjectViewModelBase, IDialogAware where T : ChangeTrackingSettings
    {
        #region Constructors
        /// <summary>
        /// The order matters: custom fields are refreshed before PopulateFieldsCollections reads
        /// them, and the PropertyChanged handler is attached last, so it only reacts to changes
        /// made after construction. Because PopulateFieldsCollections is virtual, an override runs
        /// here before the derived constructor's own body.
        /// </summary>
        public ChangeTrackingOptionsViewModelBase(IMSPHelper mspHelper,
                                                  IEventAggregator eventAggregator,
                                                  FieldsToIgnorePageViewModel<MSPField> taskFieldsToIgnore,
                                                  FieldsToIgnorePageViewModel<MSPAssignmentField> assignmentFieldsToIgnore) : base(mspHelper)
        {
            _taskTrackingUniqueIDFields = new ObservableCollection<IMSPField>();
            _resourceTrackingUniqueIDFields = new ObservableCollection<IMSPField>();
            _eventAggregator = eventAggregator;

            this.TaskFieldsToIgnoreVM = taskFieldsToIgnore;
            this.AssignmentFieldsToIgnoreVM = assignmentFieldsToIgnore;
            // The injected pages are told which kind of field they hold, so the same generic page
            // type serves both task and assignment ignore lists.
            TaskFieldsToIgnoreVM.FieldType = FieldType.Task;
            AssignmentFieldsToIgnoreVM.FieldType = FieldType.Assignment;
            _mspHelper.Fields.RefreshCustomFields();

            PopulateFieldsCollections();

            this.PropertyChanged += ChangeTrackingOptionsViewModelBase_PropertyChanged;
        }
        #endregion Constructors

        #region Events
        /// <summary>
        /// Raised by the save command when CloseAfterChangesSaved is set and by the close command;
        /// both results carry Settings under the "Settings" key.
        /// </summary>
        public event Action<IDialogResult> RequestClose;
        #endregion Events

        #region Private Backing Variables
        /// <summary>
        /// Set from the "CloseOnSave" dialog parameter when the dialog opens; it decides whether a
        /// successful save also closes the dialog.
        /// </summary>
        private bool _closeAfterChangesSaved;
        private ObservableCollection<IMSPField> _taskTrackingUniqueIDFields;
        private IMSPField _selectedTaskTrackingUniqueIDField;
        private ObservableCollection<IMSPField> _resourceTrackingUniqueIDFields;
        private IMSPField _selectedResourceTrackingUniqueIDField;
        private FieldsToIgnorePageViewModel<MSPField> _taskFieldsToIgnoreVM;
        private FieldsToIgnorePageViewModel<MSPAssignmentField> _assignmentFieldsToIgnoreVM;
        private T _settings;
        #endregion Private Backing Variables

        #region Public Properties
        public bool CloseAfterChangesSaved
        {
            get { return _closeAfterChangesSaved; }
            set { SetProperty(ref _closeAfterChangesSaved, value); }
        }
        public ObservableCollection<IMSPField> TaskTrackingUniqueIDFields
        {
            get { return _taskTrackingUniqueIDFields; }
            set { SetProperty(ref _taskTrackingUniqueIDFields, value); }
        }
        public IMSPField SelectedTaskTrackingUniqueIDField
        {
            get { return _selectedTaskTrackingUniqueIDField; }
            set { SetProperty(ref _selectedTaskTrackingUniqueIDField, value); }
        }
        public ObservableCollection<IMSPField> ResourceTrackingUniqueIDFields
        {
            get { return _resourceTrackingUniqueIDFields; }
            set { SetProperty(ref _resourceTrackingUniqueIDFields, value); }
        }
        public IMSPField SelectedResourceTrackingUniqueIDField
        {
            get { return _selectedResourceTrackingUniqueIDField; }
            set { SetProperty(ref _selectedResourceTrackingUniqueIDField, value); }
        }
        public FieldsToIgnorePageViewModel<MSPField> TaskFieldsToIgnoreVM
        {
            get { return _taskFieldsToIgnoreVM; }
            set { SetProperty(ref _taskFieldsToIgnoreVM, value); }
        }
        public FieldsToIgnorePageViewModel<MSPAssignmentField> AssignmentFieldsToIgnoreVM
        {
            get { return _assignmentFieldsToIgnoreVM; }
            set { SetProperty(ref _assignmentFieldsToIgnoreVM, value); }
        }
        /// <summary>
        /// Assigning a new Settings object makes the handler reselect both tracking ID fields from
        /// the constants it holds.
        /// </summary>
        public T Settings
        {
            get { return _settings; }
            set { SetProperty(ref _settings, value); }
        }
        #endregion Public Properties

        #region Public Methods
        /// <summary>
        /// Each selection change writes the chosen field's constant back into Settings, so the two
        /// selected items and the two settings constants stay in step. For example, assigning
        /// Settings whose TrackingUniqueIDField is pjTaskUniqueID selects the first task list
        /// entry, and the handler then writes the same constant back.
        /// </summary>
        private void ChangeTrackingOptionsViewModelBase_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Monitor the Settings properties to update view when the view's Settings object changes (this is important for opening a saved view)
            if (e.PropertyName == "Settings")
            {
                // Assigning Settings reselects both fields by constant; if no listed field
                // matches, the selection becomes null and the handler below leaves Settings as is.
                SelectedTaskTrackingUniqueIDField = TaskTrackingUniqueIDFields.Where(f => f.FieldConstant == Settings.TrackingUniqueIDField).FirstOrDefault();
                SelectedResourceTrackingUniqueIDField = ResourceTrackingUniqueIDFields.Where(f => f.FieldConstant == Settings.ResourceTrackingUniqueIDField).FirstOrDefault();
            }

            // If tracking field is changed, also update settings
            if (e.PropertyName == "SelectedTaskTrackingUniqueIDField" && SelectedTaskTrackingUniqueIDField != null)
            {
                // Settings must already be assigned when a field is picked, because the constant
                // is written straight into it.
                Settings.TrackingUniqueIDField = SelectedTaskTrackingUniqueIDField.FieldConstant;
            }

            // If resource tracking field is changed, also update settings
            if (e.PropertyName == "SelectedResourceTrackingUniqueIDField" && SelectedResourceTrackingUniqueIDField != null)
            {
                Settings.ResourceTrackingUniqueIDField = SelectedResourceTrackingUniqueIDField.FieldConstant;
            }
        }
        #endregion Public Methods

        #region Protected Methods
        /// <summary>
        /// Turns saved enum values into rows on an ignore page: for each value one
        /// IgnorableMSPField row is appended, with its own copy of the page's ignorable fields and
        /// the matching entry preselected. Existing rows are not cleared, so a second call appends
        /// the same rows again. An empty array adds nothing, and a value with no matching field
        /// gives a row with no selection, which saving then skips.
        /// </summary>
        protected void PopulateIgnoredFields<T1, T2>(T1[] savedFieldsToIgnore, FieldsToIgnorePageViewModel<T2> ignoreFieldsVM)
            where T1 : struct, Enum
            where T2 : class, IMSPField
        {
            foreach (T1 msprop in savedFieldsToIgnore)
            {
                // Add new ignored field and rebind fields list to avoid dropdowns on new ignored field record from all displaying the same selection when one is selected
                IgnorableMSPField<T2> ignoredField = new IgnorableMSPField<T2>() { Fields = new ObservableCollection<T2>(ignoreFieldsVM.IgnorableFields.Cast<T2>()) };

                // The test is on the generic type argument, so PjField values match by
                // FieldConstant. The other branch casts to PjAssignmentField and
                // MSPAssignmentField, so it expects those types. The object casts are needed
                // because a generic enum cannot be cast straight to a concrete enum.
                if (typeof(T1) == typeof(PjField))
                {
                    ignoredField.SelectedIgnoredField = ignoredField.Fields.Where(fld => fld.FieldConstant == (PjField)(object)msprop).FirstOrDefault();
                }
                else
                {
                    ignoredField.SelectedIgnoredField = ignoredField.Fields.Where(fld => ((MSPAssignmentField)(object)fld).AssignmentFieldConstant == (PjAssignmentField)(object)msprop).FirstOrDefault();
                }
                ignoreFieldsVM.IgnoredFields.Add(ignoredField);
            }
        }
        #endregion Protected Methods

        #region Protected Virtual Methods
        /// <summary>
        /// Called during save after the ignore lists are copied into Settings and before
        /// Settings.Save, so a subclass writes its own values into Settings at that point.
        /// </summary>
        protected abstract void SaveSpecificSettings();

        /// <summary>
        /// One list is reused for both collections. Task candidates are the built-in Task Unique ID
        /// followed by all text task fields. Resource candidates are Resource Unique ID, Initials
        /// and Code followed by all text resource fields. The built-in unique ID is always first in
        /// each list.
        /// </summary>
        protected virtual void PopulateFieldsCollections()
        {
            List<IMSPField> fields = new List<IMSPField>();

            // Populate Task tracking field collection
            fields.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskUniqueID));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            // The ObservableCollection constructor copies the list's items, so clearing the list
            // for the resource fields leaves the task collection intact.
            this.TaskTrackingUniqueIDFields = new ObservableCollection<IMSPField>(fields);

            // Populate Resource tracking field collection
            fields.Clear();
            fields.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceUniqueID));
            fields.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceInitials));
            fields.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceCode));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjResource));
            this.ResourceTrackingUniqueIDFields = new ObservableCollection<IMSPField>(fields);

        }
        #endregion Protected Virtual Methods

        #region Saving Settings
        /// <summary>
        /// Saves the change tracking settings to the project.
        /// </summary>
        public DelegateCommand SaveSettingsCommand => _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand));

        DelegateCommand _saveSettingsCommand;
        
        /// <summary>
        /// Validation comes first and returns early with the dialog still open, so nothing is
        /// written to Settings when a chosen ID field holds repeated values.
        /// </summary>
        void ExecuteSaveSettingsCommand()
        {
            // Test if tracking unique ID fields are actually unique
            if (SelectedTaskTrackingUniqueIDField.FieldConstant != PjField.pjTaskUniqueID)
            {
                // Only a custom field is scanned across the active project's tasks; the built-in
                // Task Unique ID is accepted without a scan.
                if (!_mspHelper.Application.ActiveProject.Tasks.ValuesInFieldAreUnique(SelectedTaskTrackingUniqueIDField.FieldConstant))
                {
                    WF.MessageBox.Show($"The task field \"{SelectedTaskTrackingUniqueIDField.FullName}\" does not contain only unique values and therefore cannot be used as the Tracking Unique ID field. Please select a different field.", "BRASATEC Tools", WF.MessageBoxButtons.OK, WF.MessageBoxIcon.Warning);
                    return;
                }
            }

            // The resource check runs only after the task check passes, and it applies to Initials
            // and Code as well as to text fields.
            if (SelectedResourceTrackingUniqueIDField.FieldConstant != PjField.pjResourceUniqueID)
            {
                if (!_mspHelper.Application.ActiveProject.Resources.ValuesInFieldAreUnique(SelectedResourceTrackingUniqueIDField.FieldConstant))
                {
                    WF.MessageBox.Show($"The resource field \"{SelectedResourceTrackingUniqueIDField.FullName}\" does not contain only unique values and therefore cannot be used as the Tracking Unique ID field. Please select a different field.", "BRASATEC Tools", WF.MessageBoxButtons.OK, WF.MessageBoxIcon.Warning);
                    return;
                }
            }
            

            Settings.TaskFieldsToIgnore = Array.Empty<PjField>();
            Settings.AssignmentFieldsToIgnore = Array.Empty<PjAssignmentField>();

            // A row with no selected field is skipped here, after the
            // uniqueness checks have passed but before anything is saved.
            Settings.TaskFieldsToIgnore = TaskFieldsToIgnoreVM.IgnoredFields.Where(f => f.SelectedIgnoredField != null).Select(f => f.SelectedIgnoredField.FieldConstant).ToArray();
            // Assignment rows are read through AssignmentFieldConstant, while task rows use
            // FieldConstant.
            Settings.AssignmentFieldsToIgnore = AssignmentFieldsToIgnoreVM.IgnoredFields.Where(f => f.SelectedIgnoredField != null).Select(f => f.SelectedIgnoredField.AssignmentFieldConstant).ToArray();

            // The subclass hook runs before the save, so its values are stored together with the
            // ignore lists.
            SaveSpecificSettings();

            // The message below says the settings live in the project, so they persist only once
            // the project file itself is saved.
            Settings.Save();
            // Only the Record and Import modes publish an event; any other mode saves without
            // notifying subscribers.
            if (Settings.Mode == ChangeTrackingMode.Record)
            {
                _eventAggregator.GetEvent<ChangeRecordingSettingsSaved>().Publish();
            }

            if(Settings.Mode == ChangeTrackingMode.Import)
            {
                _eventAggregator.GetEvent<ChangeImportingSettingsSaved>().Publish();
            }

            // Prompt user to save if they want to as the settings are saved as part of the file
            if (WF.MessageBox.Show("Change tracking setting have been saved to the project.\n\nYou must save this project file for changes to be remembered. Would you like to save the project now?", "BRASATEC Tools", WF.MessageBoxButtons.YesNo, WF.MessageBoxIcon.Question) == WF.DialogResult.Yes)
            {
                // Saves the active project file only if the user answers Yes; the settings were
                // already stored in the project either way.
                _mspHelper.Application.FileSave();
            }
            // Provide settings in return values, so the caller can access the values.
            if (CloseAfterChangesSaved)
            {
                // When CloseAfterChangesSaved is false the dialog stays open after saving and no
                // result is raised.
                var dialogResults = new DialogResult(ButtonResult.OK);
                dialogResults.Parameters.Add("Settings", Settings);
                RequestClose?.Invoke(dialogResults);
            }
        }
        #endregion Saving Settings


        #region Dialog Closing Commands

        /// <summary>
        /// Close the dialog window without closing change tracking mode
        /// </summary>
        public DelegateCommand CloseCommand => _closeCommand ?? (_closeCommand = new DelegateCommand(ExecuteCloseCommand));

        DelegateCommand _closeCommand;

        /// <summary>
        /// Settings is returned even on Cancel, and it can hold tracking ID constants already
        /// written by the selection handler although they were never saved.
        /// </summary>
        void ExecuteCloseCommand()
        {
            // Provide settings in return values, so the caller can access the values.
            var dialogResults = new DialogResult(ButtonResult.Cancel);
            dialogResults.Parameters.Add("Settings", Settings);
            RequestClose?.Invoke(dialogResults);
        }

        /// <summary>
        /// Closing is never blocked, whether or not the settings were saved.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public virtual void OnDialogClosed()
        {

        }

        /// <summary>
        /// The "CloseOnSave" parameter is the only value read from the opening parameters.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            CloseAfterChangesSaved = parameters.GetValue<bool>("CloseOnSave");

        }
        #endregion Dialog Closing Commands
    }
}
