/*
 * Pairs a section title with the audit results listed under it on the summary sheet.
 */
using System.Collections.Generic;

namespace TalteRo.ScheduleHealth.General
{
    public class AuditResultList
    {
        #region Properties
        public string Name { get; set; }

        public IEnumerable<IAdvancedScheduleAuditResult> AuditResults { get; set; }
        #endregion
    }
}
