/*
 * Models a non-enterprise Project field whose display text combines its built-in name with any
 * custom name the application reports for it. The base constructor resolves Name first, then the
 * custom name is read, and only then are DisplayName and FullName derived from both; Refresh
 * repeats that same order.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using Newtonsoft.Json;

namespace MSProjectUtilities.Fields
{
    /// <summary>
    /// MS Project Local Field Model
    /// </summary>
    public class MSPLocalField : MSPField, IMSPLocalField
    {
        private string _customName;

        /// <summary>
        /// Gets the custom name of the field.
        /// </summary>
        [JsonIgnoreAttribute]
        public string CustomName
        {
            get => _customName;
            private set => SetProperty(ref _customName, value);
        }

        /// <summary>
        /// Builds the "None" placeholder: the base parameterless constructor has already set all
        /// three names to "None", and with CustomName still null both setters below keep "None".
        /// </summary>
        internal MSPLocalField()
        {
            IsEnterprise = false;
            SetDisplayName();
            SetFullName();
        }

        public MSPLocalField(PjField fieldConstant, Application prjApp) : base(fieldConstant, prjApp)
        {
            IsEnterprise = false;
            IsNull = false;
            SetCustomName(prjApp);
            SetDisplayName();
            SetFullName();
        }

        private void SetCustomName(Application prjApp)
        {
            // A blank name or "None" in any letter case means there is no usable constant, so no
            // application lookup is made.
            if (!string.IsNullOrWhiteSpace(Name) && Name.ToLower() != "none")
            {
                try
                {
                    CustomName = prjApp.CustomFieldGetName((PjCustomField)FieldConstant);
                }
                catch (Exception)
                {
                    //field has no custom name!
                    CustomName = string.Empty;
                }
            }
            else
            {
                CustomName = string.Empty;
            }
        }

        private void SetDisplayName()
        {
            if (!string.IsNullOrWhiteSpace(CustomName))
            {
                DisplayName = CustomName;
                return;
            }

            DisplayName = Name;
        }

        private void SetFullName()
        {
            if (string.IsNullOrWhiteSpace(CustomName))
            {
                FullName = Name;
                return;
            }

            // Example: Name "Text1" with CustomName "Owner" gives "Text1 (Owner)".
            FullName = $"{Name} ({CustomName})";
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public override void Refresh(Application prjApp)
        {
            // The base step may reset the field to "None", so the custom name is read again
            // afterwards. SetDisplayName and SetFullName must follow SetCustomName because both
            // read CustomName.
            base.Refresh(prjApp);
            SetCustomName(prjApp);
            SetDisplayName();
            SetFullName();
        }
    }
}
