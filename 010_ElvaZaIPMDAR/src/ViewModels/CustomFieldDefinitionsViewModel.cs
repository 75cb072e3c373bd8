/*
 * Builds ten editable rows that map custom field slots to Project fields or document properties
 * for one entity type (project, task or resource), loading and saving each row's choice and
 * comments in the matching definitions object of the shared settings. InitializeComponents reads
 * that object, builds the option list and creates the rows; each row gets its own handler that
 * writes edits straight back into the settings object it was loaded from. When the settings
 * replace the definitions for this entity type, the rows are cleared and rebuilt. Task and
 * resource rows hold IMSPField options; project rows hold description strings of MSPBuiltInDocProp
 * values.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using ElvaZa.IPMDAR.Settings;
using CyraVik.Common.TextServices;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace ElvaZa.IPMDAR.ViewModels
{
    public partial class CustomFieldDefinitionsViewModel<ENUM, OBJ> : IPMDARViewModelBase where ENUM : struct, IConvertible
    {
        /// <summary>
        /// Rebuilds clear and refill this same instance rather than assigning a new collection.
        /// </summary>
        private ObservableCollection<FieldSelectionModel<OBJ>> _customFieldDefinitions;
        private MSPEntityType _entityType;

        public ObservableCollection<FieldSelectionModel<OBJ>> CustomFieldDefinitions
        {
            get => _customFieldDefinitions;
            set => SetProperty(ref _customFieldDefinitions, value);
        }

        public MSPEntityType EntityType { get => _entityType; set => SetProperty(ref _entityType, value); }

        /// <summary>
        /// EntityType must be set before InitializeComponents, since it chooses both the settings
        /// object and the option list.
        /// </summary>
        public CustomFieldDefinitionsViewModel(IMSPHelper mspHelper, I_IPMDAR_Settings settings, MSPEntityType entityType) : base(settings)
        {
            _customFieldDefinitions = new ObservableCollection<FieldSelectionModel<OBJ>>();
            _mspHelper = mspHelper;
            EntityType = entityType;
            InitializeComponents();

            // Subscribed only after the first build, so only later changes to the settings trigger
            // a rebuild.
            this.Settings.PropertyChanged += Settings_PropertyChanged;
        }



        private void Settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only the definitions property that matches this view model's EntityType triggers a
            // rebuild; the other two are ignored.
            if (e.PropertyName == nameof(I_IPMDAR_Settings.ProjectCustomFieldDefinitions) && EntityType == MSPEntityType.Project)
            {
                InitializeComponents();
            }
            if (e.PropertyName == nameof(I_IPMDAR_Settings.TaskCustomFieldDefinitions) && EntityType == MSPEntityType.Task)
            {
                InitializeComponents();
            }
            if (e.PropertyName == nameof(I_IPMDAR_Settings.ResourceCustomFieldDefinitions) && EntityType == MSPEntityType.Resource)
            {
                InitializeComponents();
            }
        }

        private void InitializeComponents()
        {
            var fieldOptions = new List<OBJ>();
            IPMDAR_CustomFieldDefinitionsSettings<ENUM> currentData = null;
            switch (EntityType)
            {
                case MSPEntityType.Task:
                    // The as cast relies on ENUM matching the type argument of the stored settings
                    // object.
                    currentData = Settings.TaskCustomFieldDefinitions as IPMDAR_CustomFieldDefinitionsSettings<ENUM>;
                    fieldOptions = GetFieldOptions();

                    break;
                case MSPEntityType.Resource:
                    currentData = Settings.ResourceCustomFieldDefinitions as IPMDAR_CustomFieldDefinitionsSettings<ENUM>;
                    fieldOptions = GetFieldOptions();
                    // Resource rows also offer initials and group, appended after the none option
                    // and the resource custom fields.
                    fieldOptions.Add((OBJ)(object)(_mspHelper.Fields.GetMSPField(PjField.pjResourceInitials)));
                    fieldOptions.Add((OBJ)(object)(_mspHelper.Fields.GetMSPField(PjField.pjResourceGroup)));
                    break;
                case MSPEntityType.Project:
                    currentData = Settings.ProjectCustomFieldDefinitions as IPMDAR_CustomFieldDefinitionsSettings<ENUM>;
                    // One option per enum value, in declaration order, each being the value's
                    // description converted to OBJ, so OBJ must accept a string here.
                    foreach (MSPBuiltInDocProp item in Enum.GetValues(typeof(MSPBuiltInDocProp)))
                    {
                        fieldOptions.Add((OBJ)Convert.ChangeType(item.DescriptionAttr(), typeof(OBJ)));
                    }
                    break;
            }

            CustomFieldDefinitions.Clear();
            // Always exactly ten rows; i = 3 gives the property name "Field03" and label "Field
            // 3", while i = 10 gives "Field10".
            for (int i = 1; i <= 10; i++)
            {
                string fieldNum = "Field";
                if (i<10)
                {
                    fieldNum += $"0{i}";
                }
                else
                {
                    fieldNum += $"{i}";
                }

                FieldSelectionModel<OBJ> fieldModel = new FieldSelectionModel<OBJ>() { LabelName = $"Field {i}", FieldOptions = new ObservableCollection<OBJ>(fieldOptions)};
                // Looks up the settings property whose name equals fieldNum by reflection, so the
                // settings type must expose Field01 to Field10 holding
                // IPMDAR_CustomFieldDefinitionSettings<ENUM>.
                var savedFieldDef = ((object)currentData)
                    .GetType()
                    .GetProperties().ToList()
                    .Where(prop => prop.Name == fieldNum)
                    .Select(prop => prop.GetValue(((object)currentData)) as IPMDAR_CustomFieldDefinitionSettings<ENUM>).FirstOrDefault();
                if (EntityType != MSPEntityType.Project)
                {
                    var fieldOptionsMSPField = fieldOptions.Select(f=>f as IMSPField).ToList();
                    IMSPField selectedField = null;
                    if (savedFieldDef.FieldConstant.HasValue)
                    {
                        // The saved ENUM value is read as a PjField and compared with each
                        // option's constant; the first match wins.
                        selectedField = fieldOptionsMSPField.Where(f => { if (f.FieldConstant == (PjField)(object)savedFieldDef.FieldConstant) { return true; } return false; }).FirstOrDefault();
                    }
                    if (selectedField == null)
                    {
                        // With no saved value or no matching option, the first option that reports
                        // IsNull is selected.
                        selectedField = fieldOptionsMSPField.Where(f => f.IsNull).FirstOrDefault();
                    }
                    fieldModel.SelectedField = (OBJ)selectedField;
                }
                else
                {

                    var MSPBuiltInDocPropNames = fieldOptions.Select(f => f as string).ToList();
                    string selectedField = string.Empty;
                    if (savedFieldDef.FieldConstant.HasValue)
                    {
                        // Matches by comparing each option string with the description of the
                        // saved enum value.
                        selectedField = MSPBuiltInDocPropNames.Where(f => {
                            string savedDescription = ((MSPBuiltInDocProp)(object)savedFieldDef.FieldConstant).DescriptionAttr();
                            if (f == savedDescription) { return true; } return false; }).FirstOrDefault();
                    }
                    // Stays an empty string when nothing is saved or no description matches.
                    fieldModel.SelectedField = (OBJ)Convert.ChangeType(selectedField, typeof(OBJ));
                }
                fieldModel.Comments = savedFieldDef.Comments;

                // The handler captures savedFieldDef, so each edit updates the settings entry this
                // row was loaded from, not a fresh lookup.
                fieldModel.PropertyChanged += (object sender, PropertyChangedEventArgs e) =>
                {
                    if (e.PropertyName == nameof(fieldModel.SelectedField))
                    {
                        if (EntityType != MSPEntityType.Project)
                        {
                            var fieldModelField = fieldModel.SelectedField as IMSPField;
                            if (fieldModelField.IsNull)
                            {
                                savedFieldDef.FieldConstant = null;
                            }
                            else
                            {
                                // The option's PjField constant is converted into ENUM before
                                // being stored.
                                savedFieldDef.FieldConstant = (ENUM)Convert.ChangeType(fieldModelField.FieldConstant, typeof(ENUM));
                            }
                        }
                        else
                        {
                            // A null selection clears the saved value; otherwise the first enum
                            // value whose description equals the selected string is stored, and
                            // with no match the saved value is left unchanged.
                            foreach (MSPBuiltInDocProp item in Enum.GetValues(typeof(MSPBuiltInDocProp)))
                            {
                                if (fieldModel.SelectedField == null) { savedFieldDef.FieldConstant = null; }
                                else if (item.DescriptionAttr() == fieldModel.SelectedField.ToString())
                                {
                                    savedFieldDef.FieldConstant = (ENUM)Convert.ChangeType(item, typeof(ENUM));
                                    break;
                                }
                            }
                        }
                    }
                    if (e.PropertyName == nameof(fieldModel.Comments))
                    {
                        savedFieldDef.Comments = fieldModel.Comments;
                    }
                };

                CustomFieldDefinitions.Add(fieldModel);
            }
        }
        /// <summary>
        /// The none option always comes first, followed by the helper's custom fields whose
        /// EntityType matches this view model, in helper order.
        /// </summary>
        private List<OBJ> GetFieldOptions()
        {
            var fieldOptions = new List<OBJ>();
            fieldOptions.Add((OBJ)(object)(MSPField.NoneField()));
            // Filters a copy of the helper's CustomFields list.
            foreach (IMSPField item in new List<IMSPField>(_mspHelper.Fields.CustomFields).Where(f => f.EntityType == EntityType))
            {
                fieldOptions.Add((OBJ)(item));
            }
            return fieldOptions;
        }

    }
}
