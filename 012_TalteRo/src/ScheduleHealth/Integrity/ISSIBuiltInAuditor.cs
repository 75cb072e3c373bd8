/*
 * Per-task integrity checks, each returning an AuditedItemResult for one task: out of sequence per
 * current schedule, dangling finish, dangling start and invalid status. Only four of the ten
 * built-in audit types have methods here.
 */
using Microsoft.Office.Interop.MSProject;
using MSP = Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Extensions;
using MSProjectUtilities;

namespace TalteRo.ScheduleHealth.Integrity
{
    public interface ISSIBuiltInAuditor
    {
        AuditedItemResult AuditForOutOfSequencePerCurrentSchedule(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditTaskForDanglingFinish(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditTaskForDanglingStart(Microsoft.Office.Interop.MSProject.Task t);

        AuditedItemResult AuditTaskForInvalidStatus(Microsoft.Office.Interop.MSProject.Task t);
    }
}
