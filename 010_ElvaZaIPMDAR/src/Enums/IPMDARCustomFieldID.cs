/*
 * Lists the ten custom field slots plus NONE, each with a Description label such as "Field 01".
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum IPMDARCustomFieldID
    {
        [Description("NONE")]
        NONE = -1,
        /// <summary>
        /// FIELD_01 is 0 and FIELD_10 is 9, so a member's integer value is one less than its field
        /// number. NONE sits at -1, below them all.
        /// </summary>
        [Description("Field 01")]
        FIELD_01,
        [Description("Field 02")]
        FIELD_02,
        [Description("Field 03")]
        FIELD_03,
        [Description("Field 04")]
        FIELD_04,
        [Description("Field 05")]
        FIELD_05,
        [Description("Field 06")]
        FIELD_06,
        [Description("Field 07")]
        FIELD_07,
        [Description("Field 08")]
        FIELD_08,
        [Description("Field 09")]
        FIELD_09,
        [Description("Field 10")]
        FIELD_10
    }
}
