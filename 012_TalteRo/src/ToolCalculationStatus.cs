/*
 * Whether a tool calculates automatically or manually; Automatic is 0.
 */
namespace TalteRo
{
    public enum ToolCalculationStatus
    {
        Automatic,
        Manual,
    }
}
