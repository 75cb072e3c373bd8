/*
 * Carries the exporter's input: the main result list, any additional lists and the four
 * inspected-task counts written to the totals block.
 */
using System.Collections.Generic;

namespace TalteRo.ScheduleHealth.General
{
    public class AuditReportInfo
    {
        #region Properties
        public AuditResultList MainAuditResultList { get; set; }

        public List<AuditResultList> AdditionalAuditResultLists { get; set; }

        public int TotalItemsInspected { get; set; }

        public int CompleteItemsInspected { get; set; }

        public int IncompleteItemsInspected { get; set; }

        public int BaselinedItemsInspected { get; set; }
        #endregion

        #region Constructors
        /// <summary>
        /// Both list properties start non-null, but the main list's AuditResults stays null until
        /// it is assigned.
        /// </summary>
        public AuditReportInfo()
        {
            MainAuditResultList = new AuditResultList();

            AdditionalAuditResultLists = new List<AuditResultList>();
        }
        #endregion
    }
}
