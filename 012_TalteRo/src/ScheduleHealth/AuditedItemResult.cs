/*
 * Holds the pass flag and the failed-item record for one audited task.
 */
using Prism.Mvvm;

namespace TalteRo.ScheduleHealth
{
    public class AuditedItemResult
    {
        public bool Passed { get; set; }
        public FailedItemModel FailedItem { get; set; }
    }
}
