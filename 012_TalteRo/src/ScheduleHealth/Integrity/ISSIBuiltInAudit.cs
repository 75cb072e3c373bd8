/*
 * A schedule audit tagged with the built-in integrity check it performs.
 */
namespace TalteRo.ScheduleHealth.Integrity
{
    public interface ISSIBuiltInAudit : IScheduleAudit
    {
        BRASATECBuiltInAuditType BuiltInAuditType { get; }
    }
}
