/*
 * Runs one of several built-in checks on a single Microsoft Project task and feeds each outcome
 * into the audit's AdvancedScheduleAuditResult. The constructor takes the auditor from Prism's
 * ContainerLocator, so the container has to be set up before an instance is created. Run chooses a
 * check from BuiltInAuditType, hands the task to the matching auditor method, and passes that
 * method's item result to Result.Update.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Ioc;
using Tsk = Microsoft.Office.Interop.MSProject.Task;
using TalteRo.ScheduleHealth.Integrity;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth
{
    public class BRASATECBuiltInTaskAudit : TaskScheduleAudit, ISSIBuiltInAudit
    {
        /// <summary>
        /// Resolved once in the constructor and reused for every task.
        /// </summary>
        private ISSIBuiltInAuditor builtInAuditor;
        public BRASATECBuiltInAuditType BuiltInAuditType { get; set; }
        public BRASATECBuiltInTaskAudit()
        {
            builtInAuditor = ContainerLocator.Container.Resolve<ISSIBuiltInAuditor>();
            AuditType = AuditType.BRASATECBuiltIn;
            Result = AdvancedScheduleAuditResult.FromAudit(this);
        }
       
        public override AuditedItemResult Run(Tsk t)
        {
            // Stays null for a null task and for any audit type that has no check in the switch
            // below.
            AuditedItemResult air = null;
            if(t == null)
            {
                // A null task returns before Result.Update, so it does not count as audited.
                return air;
            }

            switch(BuiltInAuditType)
            {
                case BRASATECBuiltInAuditType.DanglingStart:
                    air = builtInAuditor.AuditTaskForDanglingStart(t);
                    break;
                case BRASATECBuiltInAuditType.DanglingFinish:
                    air = builtInAuditor.AuditTaskForDanglingFinish(t);
                    break;
                case BRASATECBuiltInAuditType.InvalidStatus:
                    air = builtInAuditor.AuditTaskForInvalidStatus(t);
                    break;
                case BRASATECBuiltInAuditType.DependencyOutOfSequencePerCurrentSchedule:
                    air = builtInAuditor.AuditForOutOfSequencePerCurrentSchedule(t);
                    break;
                // These types leave air null. Result.Update ignores null, so for these types no
                // task is counted in the score.
                case BRASATECBuiltInAuditType.DependencyOutOfSequencePerBaselinePlan:
                    break;
                case BRASATECBuiltInAuditType.OutOfSyncChildAndParentBaselineDates:
                    break;
                case BRASATECBuiltInAuditType.OutOfSyncChildAndParentBaselineCost:
                    break;
                case BRASATECBuiltInAuditType.OutOfSyncChildAndParentBaselineWork:
                    break;
                case BRASATECBuiltInAuditType.PhysicalPercentCompleteIncorrect:
                    break;
            }

            Result.Update(air);
            return air;
        }
    }
}
