/*
 * Runs a list of schedule audits over a project's tasks, using the settings object to choose the
 * task set and to filter tasks out. Each audit is applied to every chosen task in turn.
 * User-defined and built-in task audits are each dispatched through their own Run method, and
 * those audits keep their per-audit results themselves. The constructor hands the multi-project
 * helper to the base class's mph field.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using CyraVik.Common.ProgressIndication;
using TalteRo.ScheduleHealth.General;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace TalteRo.ScheduleHealth.Integrity
{
    public class SSIAuditRunner : ScheduleAuditRunnerBase
    {
        public ISSIAuditorSettings Settings { get; set; }
        private readonly IProgressKeeper progressKeeper;

        public SSIAuditRunner(ISSIAuditorSettings settings, IMSPIntegratedProjectHelper multiProjectHelper, IProgressKeeper progressKeeper) : base()
        {
            Settings = settings;
            base.mph = multiProjectHelper;
            this.progressKeeper = progressKeeper;
        }

        public List<IAdvancedScheduleAuditResult> RunAudits(Project prj, List<IScheduleAudit> auditsToRun)
        {
            var returnValue = new List<IAdvancedScheduleAuditResult>();

            // A null project, a null audit list or an empty audit list ends the run before any
            // task is read from the project.
            if (auditsToRun == null || prj == null)
            {
                return returnValue;
            }

            if (!auditsToRun.Any())
            {
                return returnValue;
            }

            // The task set is fetched once and reused for every audit, so all audits see the same
            // tasks.
            var tasks = GetAuditableTaskArray(prj, Settings.RunFor);

            foreach (var audit in auditsToRun)
            {
                foreach (var t in tasks)
                {
                    // Audits whose InspectionObject is not Tasks are passed over for every task.
                    if (audit.AuditType == AuditType.UserDefined)
                    {
                        if (audit.InspectionObject == InspectionObjectType.Tasks)
                        {
                            //Now run the audit
                            (audit as SSIUserDefinedTaskAudit).Run(t);
                        }
                    }
                    else
                    {
                        if (audit.InspectionObject == InspectionObjectType.Tasks)
                        {
                            //Now run the audit
                            (audit as BRASATECBuiltInTaskAudit).Run(t);
                        }
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Gives false for a null task, for an inactive task when ExcludeInactiveTasks is on, and
        /// for a task whose exclusion flag field reads "Yes" in any letter case when
        /// ObserveExclusionFlag is on; every other task gives true.
        /// </summary>
        protected override bool TaskIsUniversallyAuditable(Task t)
        {
            if (t != null)
            {
                if (Settings.ExcludeInactiveTasks && !t.IsActive())
                {
                    return false;
                }

                if (Settings.ObserveExclusionFlag)
                {
                    if (t.GetField(Settings.ExclusionFlagField).Equals("Yes", StringComparison.InvariantCultureIgnoreCase))
                    {
                        return false;
                    }
                }
            }
            else
            {
                return false;
            }

            return true;
        }
    }
}
