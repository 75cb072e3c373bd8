/*
 * Task-level schedule audit tagged with the DCMA audit type; its DCMA kind stays at the enum
 * default unless assigned within the assembly.
 */
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth.DCMA
{
    public class DCMATaskAudit : TaskScheduleAudit, IDCMAAudit
    {
        
        public DCMATaskAudit() : base()
        {
            this.AuditType = ScheduleHealth.AuditType.DCMA;
        }

        public DCMAAuditType DCMAAuditType { get; internal set; }

        public override AuditedItemResult Run(Task t)
        {
            throw new System.NotImplementedException();
        }
    }
}
