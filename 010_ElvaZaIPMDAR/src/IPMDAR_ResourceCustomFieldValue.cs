/*
 * Holds one custom field value for the resource named by ResourceID.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_ResourceCustomFieldValue
    {
        public string ResourceID { get; set; }
        public IPMDARCustomFieldID CustomFieldID { get; set; }
        public string Value { get; set; }
    }
}
