/*
 * Result state for one audit: items are fed in through Update as AuditedItemResults, and Reset and
 * Calculate act on the tally. Failures sit in an ObservableCollection, so bound views are notified
 * of changes.
 */
using MSProj = Microsoft.Office.Interop.MSProject;
using System.Collections.ObjectModel;
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using Newtonsoft.Json;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth
{
    public interface IAdvancedScheduleAuditResult
    {
        ObservableCollection<FailedItemModel> FailedItems { get; }
        bool HasFailedItems { get; }
        double Denominator { get; set; }
        double Numerator { get; set; }
        bool Passed { get; }
        double Score { get; }
        IScheduleAudit Audit { get; }

        void Update(AuditedItemResult air);

        void Reset();

        void Calculate();
    }
}
