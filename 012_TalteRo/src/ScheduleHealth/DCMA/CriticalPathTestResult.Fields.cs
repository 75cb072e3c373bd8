/*
 * Carries the earliest and the latest MSPSimpleTask of a critical path test result.
 */
using MSProjectUtilities.Tasks;
namespace TalteRo.ScheduleHealth.DCMA
{
    public partial class CriticalPathTestResult
    {
        public MSPSimpleTask EarliestTaskInfo { get; set; }
        public MSPSimpleTask LatestTaskInfo { get; set; }
    }
}
