/*
 * Lists the kinds of contractor identifier codes, each with its text label in a Description
 * attribute. NONE is set to -1, so default(ContractorIDCodeType) is DUNS (0), not NONE.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum ContractorIDCodeType
    {
        [Description("NONE")]
        NONE = -1,
        [Description("DUNS")]
        DUNS,
        [Description("DUNS+4")]
        DUNS_PLUS_4,
        [Description("CAGE")]
        CAGE
    }
}
