/*
 * Schedule audit base that also records its DCMA audit kind, settable only within the assembly.
 */
using Newtonsoft.Json;
using TalteRo.ScheduleHealth.General;
using TalteRo.ScheduleHealth.Integrity;


namespace TalteRo.ScheduleHealth.DCMA
{
    public class DCMAAudit : ScheduleAudit, IDCMAAudit
    {
        public DCMAAuditType DCMAAuditType { get; internal set; }
    }
}
