/*
 * Dependency-level schedule audit tagged with the DCMA audit type; its DCMA kind keeps the enum
 * default unless set from inside the assembly.
 */
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth.DCMA
{

    public class DCMADependencyAudit : DependencyScheduleAudit, IDCMAAudit
    {
        public DCMAAuditType DCMAAuditType { get; internal set; }
        public DCMADependencyAudit()
        { 
            this.AuditType = ScheduleHealth.AuditType.DCMA;
        }


        public override AuditedItemResult Run(TaskDependency tDep)
        {
            throw new System.NotImplementedException();
        }
    }
}
