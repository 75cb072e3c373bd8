/*
 * Offers two resource field choices, one giving resource names and one giving element of cost, and
 * keeps both in sync with Settings.ResourceFieldData. The constructor fills the option lists
 * first, then selects the saved fields, and only then starts listening. After that, a user change
 * writes the field constant back into the settings, and a replaced ResourceFieldData reloads the
 * selections.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using ElvaZa.IPMDAR.Settings;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace ElvaZa.IPMDAR.ViewModels
{
    public partial class ResourceAssignmentViewModel : CrossReferencerBase
    {
        private IMSPField _selectedResourceNameField, _selectedElementOfCostField;
        private ObservableCollection<IMSPField> _resourceNameFieldOptions, _elementOfCostFieldOptions;

        /// <inheritdoc cref="IMSPField"/>
        public IMSPField SelectedResourceNameField
        {
            get => _selectedResourceNameField;
            set => SetProperty(ref _selectedResourceNameField, value);
        }

        /// <inheritdoc cref="SelectedResourceNameField"/>
        public ObservableCollection<IMSPField> ResourceNameFieldOptions { get => _resourceNameFieldOptions; set => SetProperty(ref _resourceNameFieldOptions, value); }


        /// <inheritdoc cref="IMSPField"/>
        public IMSPField SelectedElementOfCostField
        {
            get => _selectedElementOfCostField;
            set => SetProperty(ref _selectedElementOfCostField, value);
        }

        /// <inheritdoc cref="SelectedElementOfCostField"/>
        public ObservableCollection<IMSPField> ElementOfCostFieldOptions { get => _elementOfCostFieldOptions; set => SetProperty(ref _elementOfCostFieldOptions, value); }



        public ResourceAssignmentViewModel(I_IPMDAR_Settings settings, IMSPHelper mspHelper) : base(mspHelper, settings)
        {
            // Both lists exist before PopulateOptions adds to them through the properties.
            _resourceNameFieldOptions = new ObservableCollection<IMSPField>();
            _elementOfCostFieldOptions = new ObservableCollection<IMSPField>();
            Title = "Resource Information";
            // Options must be filled before SetDefaultValues, which picks the selection out of
            // these lists.
            PopulateOptions();
            SetDefaultValues();
            // Attached after the defaults are set, so loading them does not write back into the
            // settings.
            PropertyChanged += ResourceAssignmentViewModel_PropertyChanged;
            Settings.PropertyChanged += Settings_PropertyChanged;
        }

        private void Settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(Settings.ResourceFieldData))
            {
                // Detaching while the selections reload from the new ResourceFieldData keeps the
                // reload from writing values back into the object being read.
                PropertyChanged -= ResourceAssignmentViewModel_PropertyChanged;
                SetDefaultValues();
                PropertyChanged += ResourceAssignmentViewModel_PropertyChanged;
            }
        }

        private void ResourceAssignmentViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedResourceNameField))
            {
                // Only the FieldConstant is stored, not the field object itself.
                Settings.ResourceFieldData.ResourceNameField = SelectedResourceNameField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedElementOfCostField))
            {
                Settings.ResourceFieldData.ElementOfCostField = SelectedElementOfCostField.FieldConstant;
            }
        }
        /// <summary>
        /// Populates DropDown Objects
        /// </summary>
        private void PopulateOptions()
        {
            // Name and code come first, followed by every text resource field the helper returns.
            ResourceNameFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceName));
            ResourceNameFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceCode));
            ResourceNameFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjResource));

            // Type, code, group and initials come first, followed by text, number and flag
            // resource fields, in that order.
            ElementOfCostFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceType));
            ElementOfCostFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceCode));
            ElementOfCostFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceGroup));
            ElementOfCostFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjResourceInitials));
            ElementOfCostFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjResource));
            ElementOfCostFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjResource));
            ElementOfCostFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjResource));
        }

        private void SetDefaultValues()
        {
            // Each selection is resolved against its own option list from the constant saved in
            // ResourceFieldData.
            SelectedResourceNameField = GetSelectedFieldFromSettings(ResourceNameFieldOptions, Settings.ResourceFieldData.ResourceNameField);
            SelectedElementOfCostField = GetSelectedFieldFromSettings(ElementOfCostFieldOptions, Settings.ResourceFieldData.ElementOfCostField);
        }

    }
}
