/*
 * Holds one custom field value for the task named by TaskID.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_TaskCustomFieldValue
    {
        public string TaskID { get; set; }
        public IPMDARCustomFieldID CustomFieldID { get; set; }
        public string Value { get; set; }
    }
}
