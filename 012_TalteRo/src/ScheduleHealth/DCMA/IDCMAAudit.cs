/*
 * A schedule audit that also reports which DCMA check it is.
 */
namespace TalteRo.ScheduleHealth.DCMA
{
    public interface IDCMAAudit : IScheduleAudit
    {
        DCMAAuditType DCMAAuditType { get; }
    }
}
