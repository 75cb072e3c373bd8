/*
 * Edits the change importer's settings in a dialog. The constructor builds a
 * ChangeImporterSettings for the active Microsoft Project project, copies its saved ignored fields
 * and saved field-constant maps into the page view models, and then listens to the added-task and
 * changed-task option objects. While the dialog is open, switching a top-level accept option
 * rewrites the narrower accept options beneath it. On save, SaveSpecificSettings turns the task
 * and assignment mapping rows back into integer-to-integer dictionaries on Settings.
 * OnDialogClosed detaches the option listeners.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSP = Microsoft.Office.Interop.MSProject;
using CyraVik.Common;
using TalteRo.ChangeTracking;
using Prism.Services.Dialogs;
using Prism.Events;
using MibeTra.Models;
using System.Collections.Generic;
using System.ComponentModel;
using Prism.Commands;
using System.Linq;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class ChangeImporterOptionsViewModel : ChangeTrackingOptionsViewModelBase<ChangeImporterSettings>, IDialogAware
    {

        #region Properties
        public FieldMappingPageViewModel<MSPField> TaskFieldMappingVM
        {
            get { return _taskFieldMappingVM; }
            set { SetProperty(ref _taskFieldMappingVM, value); }
        }
        public FieldMappingPageViewModel<MSPAssignmentField> AssignmentFieldMappingVM
        {
            get { return _assignmentFieldMappingVM; }
            set { SetProperty(ref _assignmentFieldMappingVM, value); }
        }
        #endregion
        /// <summary>
        /// Settings must exist before the Populate calls, because they read its saved lists and
        /// dictionaries. Each mapping page gets its FieldType before it is filled, and the option
        /// handlers are attached last, after all initial values are in place.
        /// </summary>
        public ChangeImporterOptionsViewModel(IAldeTix brasatecApp, IMSPHelper mspHelper, IEventAggregator eventAggregator, FieldMappingPageViewModel<MSPField> taskFieldMappingVM, FieldMappingPageViewModel<MSPAssignmentField> assignmentFieldMappingVM, FieldsToIgnorePageViewModel<MSPField> taskFieldsToIgnore, FieldsToIgnorePageViewModel<MSPAssignmentField> assignmentFieldsToIgnore) 
            : base(mspHelper, eventAggregator, taskFieldsToIgnore, assignmentFieldsToIgnore)
        {
            Title = "Change Importer Settings";
            // Settings are tied to whichever project is active when this view model is
            // constructed.
            Settings = new ChangeImporterSettings(brasatecApp, _mspHelper.Application.ActiveProject);
            TaskFieldMappingVM = taskFieldMappingVM;
            AssignmentFieldMappingVM = assignmentFieldMappingVM;
            TaskFieldMappingVM.FieldType = FieldType.Task;
            AssignmentFieldMappingVM.FieldType = FieldType.Assignment;          
            PopulateIgnoredFields();
            PopulateFieldMappings();
            Settings.AddedTaskImportOptions.PropertyChanged += AddedTaskImportOptions_PropertyChanged;
            Settings.ChangedTaskImportOptions.PropertyChanged += ChangedTaskImportOptions_PropertyChanged;
        }

        private void PopulateIgnoredFields()
        {
            PopulateIgnoredFields(Settings.TaskFieldsToIgnore, TaskFieldsToIgnoreVM);
            PopulateIgnoredFields(Settings.AssignmentFieldsToIgnore, AssignmentFieldsToIgnoreVM);
        }


        private void PopulateFieldMappings()
        {
            PopulateFieldMappings(Settings.TaskFieldMapDictionary, TaskFieldMappingVM);
            PopulateFieldMappings(Settings.AssignmentFieldMapDictionary, AssignmentFieldMappingVM);
        }

        /// <summary>
        /// Rebuilds one mapping row per saved pair, taking fields from the page's CustomFields
        /// list; the key is the source field constant and the value is the target. For example, a
        /// saved pair 5→7 gives a row whose MapFromField is the custom field with constant 5 and
        /// whose MapToField is the one with constant 7. A constant with no matching custom field
        /// leaves that end null instead of failing, and SaveSpecificSettings later drops such
        /// half-empty rows.
        /// </summary>
        private void PopulateFieldMappings<T>(Dictionary<int, int> savedMappingDictionary, FieldMappingPageViewModel<T> fieldMappingVM) where T : class, IMSPField
        {
            // Assignment fields are matched on AssignmentFieldConstant instead of FieldConstant,
            // so the element type decides which constant is compared.
            bool isAssignment = typeof(T) == typeof(MSPAssignmentField);

            foreach (var mapping in savedMappingDictionary)
            {
                // Each row uses the page's CustomFields list as its choice list, so the selected
                // field is one of the page's own objects.
                MSPFieldMapping<T> newFieldMapping = new MSPFieldMapping<T>() { Fields = fieldMappingVM.CustomFields };
                if(isAssignment == true)
                {
                    // The cast to MSPAssignmentField holds in this branch because isAssignment has
                    // already shown that T is that type.
                    newFieldMapping.MapFromField = newFieldMapping.Fields.Where(f => (int)(f as MSPAssignmentField).AssignmentFieldConstant == mapping.Key).FirstOrDefault();
                    newFieldMapping.MapToField = newFieldMapping.Fields.Where(f => (int)(f as MSPAssignmentField).AssignmentFieldConstant == mapping.Value).FirstOrDefault();
                }
                else
                {
                    newFieldMapping.MapFromField = newFieldMapping.Fields.Where(f => (int)f.FieldConstant == mapping.Key).FirstOrDefault();
                    newFieldMapping.MapToField = newFieldMapping.Fields.Where(f => (int)f.FieldConstant == mapping.Value).FirstOrDefault();
                }
                fieldMappingVM.FieldMappings.Add(newFieldMapping);
            }
        }

        /// <summary>
        /// Cascades a changed-task accept option to the options that depend on it.
        /// AcceptChangedTasks drives every field, dependency and assignment option, while
        /// AcceptDependencyChanges and AcceptAssignmentChanges each drive their own added, deleted
        /// and changed trio.
        /// </summary>
        private void ChangedTaskImportOptions_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Detaching first keeps the setters below from re-entering this handler if they raise
            // PropertyChanged. Otherwise, setting AcceptDependencyChanges inside the first branch
            // would run the dependency cascade again as a nested call.
            Settings.ChangedTaskImportOptions.PropertyChanged -= ChangedTaskImportOptions_PropertyChanged;
            if (e.PropertyName == nameof(ChangedTaskImportSettings.AcceptChangedTasks))
            {
                Settings.ChangedTaskImportOptions.AcceptChangedFields = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptDependencyChanges = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptAddedDependencies = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptDeletedDependencies = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptChangedDependencies = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptAssignmentChanges = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptAddedAssignments = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptDeletedAssignments = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                Settings.ChangedTaskImportOptions.AcceptChangedAssignments = Settings.ChangedTaskImportOptions.AcceptChangedTasks;
            }
            // These branches test the name of the property that actually changed, so a cascade
            // started by AcceptChangedTasks never also passes through them.
            if (e.PropertyName == nameof(ChangedTaskImportSettings.AcceptDependencyChanges))
            {
                Settings.ChangedTaskImportOptions.AcceptAddedDependencies = Settings.ChangedTaskImportOptions.AcceptDependencyChanges;
                Settings.ChangedTaskImportOptions.AcceptDeletedDependencies = Settings.ChangedTaskImportOptions.AcceptDependencyChanges;
                Settings.ChangedTaskImportOptions.AcceptChangedDependencies = Settings.ChangedTaskImportOptions.AcceptDependencyChanges;
            }
            if(e.PropertyName == nameof(ChangedTaskImportSettings.AcceptAssignmentChanges))
            {
                Settings.ChangedTaskImportOptions.AcceptAddedAssignments = Settings.ChangedTaskImportOptions.AcceptAssignmentChanges;
                Settings.ChangedTaskImportOptions.AcceptDeletedAssignments = Settings.ChangedTaskImportOptions.AcceptAssignmentChanges;
                Settings.ChangedTaskImportOptions.AcceptChangedAssignments = Settings.ChangedTaskImportOptions.AcceptAssignmentChanges;
            }
            // Reattached on every path, since no branch returns early.
            Settings.ChangedTaskImportOptions.PropertyChanged += ChangedTaskImportOptions_PropertyChanged;
        }

        /// <summary>
        /// Same pattern for added tasks: turning AcceptAddedTasks on or off copies that value into
        /// the added-task field, dependency and assignment options.
        /// </summary>
        private void AddedTaskImportOptions_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Settings.AddedTaskImportOptions.PropertyChanged -= AddedTaskImportOptions_PropertyChanged;
            if (e.PropertyName == nameof(AddedTaskImportSettings.AcceptAddedTasks))
            {
                Settings.AddedTaskImportOptions.AcceptChangedFields = Settings.AddedTaskImportOptions.AcceptAddedTasks;
                Settings.AddedTaskImportOptions.AcceptAddedDependencies = Settings.AddedTaskImportOptions.AcceptAddedTasks;
                Settings.AddedTaskImportOptions.AcceptAddedAssignments = Settings.AddedTaskImportOptions.AcceptAddedTasks;
            }
            Settings.AddedTaskImportOptions.PropertyChanged += AddedTaskImportOptions_PropertyChanged;
        }

        /// <summary>
        /// Builds both maps in local dictionaries before touching Settings, so Settings is cleared
        /// only after both loops finish. If Dictionary.Add throws because two rows share a source
        /// field, the saved maps stay as they were.
        /// </summary>
        protected override void SaveSpecificSettings()
        {
            var taskMap = new Dictionary<int, int>();
            var assignmentMap = new Dictionary<int, int>();
            foreach (MSPFieldMapping<MSPField> mapping in TaskFieldMappingVM.FieldMappings)
            {
                // Rows with either end unset are skipped, which also drops rows rebuilt from
                // constants that matched no custom field.
                if (mapping.MapFromField == null || mapping.MapToField == null) continue;
                taskMap.Add((int)mapping.MapFromField.FieldConstant, (int)mapping.MapToField.FieldConstant);
            }
            foreach (MSPFieldMapping<MSPAssignmentField> mapping in AssignmentFieldMappingVM.FieldMappings)
            {
                if (mapping.MapFromField == null || mapping.MapToField == null) continue;
                assignmentMap.Add((int)mapping.MapFromField.AssignmentFieldConstant, (int)mapping.MapToField.AssignmentFieldConstant);
            }
            // Cleared and refilled in place instead of replaced, so Settings keeps its own
            // dictionary instances.
            Settings.TaskFieldMapDictionary.Clear();
            Settings.AssignmentFieldMapDictionary.Clear();
            foreach (var pair in taskMap)
            {
                Settings.TaskFieldMapDictionary.Add(pair.Key, pair.Value);
            }
            foreach (var pair in assignmentMap)
            {
                Settings.AssignmentFieldMapDictionary.Add(pair.Key, pair.Value);
            }
        }

        /// <summary>
        /// Detaches the option handlers before the base close logic, so later changes to the
        /// settings objects no longer cascade through this view model.
        /// </summary>
        public override void OnDialogClosed()
        {
            Settings.AddedTaskImportOptions.PropertyChanged -= AddedTaskImportOptions_PropertyChanged;
            Settings.ChangedTaskImportOptions.PropertyChanged -= ChangedTaskImportOptions_PropertyChanged;
            base.OnDialogClosed();
        }
        
    }
}
