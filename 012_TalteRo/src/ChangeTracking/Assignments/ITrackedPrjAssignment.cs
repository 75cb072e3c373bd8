/*
 * Describes a recorded assignment: a data sheet record owned by an IEditablePrjTask, tied to a
 * resource by native ID, tracking ID, name and type.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking.Assignments
{
    public interface ITrackedPrjAssignment : ITrackedPrjDataSheetRecord, IHasNativeUID, ITrackedChange, IChildTrackedChange<IEditablePrjTask>
    {
        int ResourceNativeUniqueID { get; }
        string ResourceTrackingUniqueID { get; }

        string ResourceName { get; }
        PjResourceTypes ResourceType { get; }


        void UpdateNativeUniqueID(int nativeUniqueID);
        /// <summary>
        /// Resource details are refreshed together from a Resource and its tracking-ID field.
        /// </summary>
        void ChangeResourceInfo(Resource r, PjField resourceTrackingUIDField);
    }
}
