/*
 * Lists the four link types between a predecessor and a successor task, each with a Description
 * label. FINISH_TO_START is 0 and so is the default.
 */
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Enums
{
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum TaskRelationhipType
    {
        [Description("Finish-to-Start")]
        FINISH_TO_START,
        [Description("Start-to-Start")]
        START_TO_START,
        [Description("Finish-to-Finish")]
        FINISH_TO_FINISH,
        [Description("Start-to-Finish")]
        START_TO_FINISH
    }
}
