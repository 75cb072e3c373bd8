/*
 * Names eleven field kinds, from text and numbers to baseline start and finish dates.
 */
namespace MSProjectUtilities
{
    public enum MSPFieldType
    {
        Text,
        Number,
        Start,
        Finish,
        Cost,
        Date,
        Duration,
        Flag,
        OutlineCode,
        BaselineStart,
        BaselineFinish
    }
}
