/*
 * A top-level tracked task whose details are refreshed from an interop Task and the tracking-ID
 * field.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking.Tasks
{
    public interface ITrackedPrjTask : ITrackedPrjTopLevelItem
    {
        void ChangeTaskInfo(Task t, PjField trackingUidField);
    }
}
