/*
 * Keeps the name and comments of a custom field definition, with Name set through SetProperty from
 * the base class. Both constructors call Reset, so Name and Comments start as empty strings rather
 * than null, and Reset leaves CustomFieldID as it was set.
 */
using Prism.Mvvm;
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_CustomFieldDefinition : IPMDAR_CustomFieldDefinitionBase
    {
        #region Public Properties
        private string _name;
        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }
        #endregion

        #region Constructor
        public IPMDAR_CustomFieldDefinition()
        {
            Reset();
        }

        public IPMDAR_CustomFieldDefinition(IPMDARCustomFieldID fieldID)
        {
            CustomFieldID = fieldID;
            Reset();
        }
        #endregion

        #region Public Methods
        public void Reset()
        {
            Name = string.Empty;
            Comments = string.Empty;
        }
        #endregion
    }
}
