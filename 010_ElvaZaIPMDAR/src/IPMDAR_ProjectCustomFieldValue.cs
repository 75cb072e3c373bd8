/*
 * Pairs a custom field ID with its text value at project level.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_ProjectCustomFieldValue
    {
        public IPMDARCustomFieldID CustomFieldID { get; set; }
        public string Value { get; set; }
    }
}
