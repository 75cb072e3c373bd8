/*
 * Whether fourteen-point results are exported in a vertical or horizontal layout.
 */
namespace TalteRo.ScheduleHealth.DCMA.FourteenPoint
{
    public enum ExportLayout
    {
        Vertical,
        Horizontal
    }
}
