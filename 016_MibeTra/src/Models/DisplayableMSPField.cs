/*
 * Copies an IMSPField's descriptive properties into a new MSPField subclass that adds a bindable
 * Visible flag.
 */
using MSProjectUtilities.Fields;
using Prism.Mvvm;
using System.Runtime.CompilerServices;

namespace MibeTra.Models
{
    public class DisplayableMSPField : MSPField
    {
        private bool _Visible;
        public bool Visible
        {
            get { return _Visible; }
            set { SetProperty(ref _Visible, value); }
        }

        public static DisplayableMSPField FromMSPField(IMSPField mspField)
        {
            DisplayableMSPField dField = new DisplayableMSPField();
            dField.Name = mspField.Name;
            dField.BaseDataType = mspField.BaseDataType;
            dField.DataType = mspField.DataType;
            dField.DisplayName = mspField.DisplayName;
            dField.EntityType = mspField.EntityType;
            dField.FieldConstant = mspField.FieldConstant;
            dField.FullName = mspField.FullName;
            dField.IsEnterprise = mspField.IsEnterprise;
            dField.IsNull = mspField.IsNull;

            // Fields without a value start hidden: IsNull true gives Visible false, and IsNull
            // false gives Visible true.
            dField.Visible = !mspField.IsNull;

            return dField;
        }
    }
}
