using System.ComponentModel;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

#pragma warning disable SA1649
namespace MSProjectUtilities.Fields
#pragma warning restore SA1649
{
    /// <summary>
    /// MS Project Enterprise Field Model
    /// </summary>
    public class MSPEnterpriseField : MSPField, IMSPEnterpriseField
    {
        /// <summary>
        /// Enterprise project department
        /// </summary>
        private string _department;

        /// <summary>
        /// Gets or sets the department.
        /// </summary>
        /// <value>The department.</value>
        [JsonIgnoreAttribute]
        public string Department
        {
            get => _department;
            set => SetProperty(ref _department, value);
        }
    
        public MSPFieldDataType DataType { get; set; }
        /// <summary>
        /// The parameterless constructor runs before Name is set, so DisplayName starts from the
        /// base default and is kept up to date by the PropertyChanged handler.
        /// </summary>
        public MSPEnterpriseField()
        {
            IsEnterprise = true;
            DisplayName = Name;
            PropertyChanged += MSPEnterpriseField_PropertyChanged;
        }

        private void MSPEnterpriseField_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // This compares the changed property name against the field's Name value, not against
            // the string "Name"; it only matches when they happen to be equal.
            if (e.PropertyName == Name)
            {
                DisplayName = Name;
                FullName = $"{Name} (Enterprise)";
            }
        }

        /// <summary>
        /// The base constructor may have fallen back to "None", in which case the names below
        /// become "None" and "None (Enterprise)" and IsNull is set to true.
        /// </summary>
        public MSPEnterpriseField(PjField fieldConstant, Application prjApp) : base(fieldConstant, prjApp)
        {
            IsEnterprise = true;
            IsNull = Name == "None";
            DisplayName = Name;
            FullName = $"{Name} (Enterprise)";
        }
    }
}
