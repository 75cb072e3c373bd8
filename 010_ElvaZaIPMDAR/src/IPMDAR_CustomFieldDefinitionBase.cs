/*
 * Abstract bindable base for custom field definitions: it holds a field ID and a Comments value,
 * and only Comments raises change notifications.
 */
using Prism.Mvvm;
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public abstract class IPMDAR_CustomFieldDefinitionBase : BindableBase
    {
        public IPMDARCustomFieldID CustomFieldID { get; set; }

        private string _comments;
        public string Comments
        {
            get { return _comments; }
            // SetProperty stores the value and notifies bound views only when it differs from the
            // current one.
            set { SetProperty(ref _comments, value); }
        }
    }
}
