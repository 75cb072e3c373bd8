/*
 * Describes the DCMA critical path length index audit: the constructor fixes both audit kinds, and
 * the focus task, path total float and path length can only be filled from within the assembly.
 */
using Newtonsoft.Json;
using TalteRo.DependencyAnalysis;
using TalteRo.ScheduleHealth.General;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.ScheduleHealth.DCMA
{
    public class CriticalPathLengthIndexAudit : DCMAAudit
    {
        public CriticalPathLengthIndexAudit() : base()
        {
            this.AuditType = AuditType.DCMA;
            this.DCMAAuditType = DCMAAuditType.CriticalPathLengthIndex;
          
        }
        public MSProjectUtilities.Tasks.MSPSimpleTask PathFocusTaskInfo { get; internal set; }

        public double PathTotalFloat { get; internal set; }

        public double PathLength { get; internal set; }



    }
}
