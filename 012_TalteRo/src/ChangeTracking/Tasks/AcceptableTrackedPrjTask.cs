/*
 * Base for task changes of the acceptable kind. It holds the task's native unique ID and its
 * tracking unique ID, and reports the record entity as a task.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Tasks
{
    public abstract class AcceptableTrackedPrjTask : AcceptableTrackedChange, ITrackedPrjTask
    {
        [JsonProperty]
        public int NativeUniqueID
        {
            get;
            protected set;
        }

        [JsonConversion.JsonDictionaryKey]
        [JsonProperty]
        public string TrackingUniqueID
        {
            get;
            protected set;
        }

        public DataSheetRecordEntity EntityType
        {
            get
            {
                return DataSheetRecordEntity.Task;
            }
        }

        public void ChangeTaskInfo(Task t, PjField trackingUidField)
        {
            this.NativeUniqueID = t.UniqueID;
            // Both IDs are re-read from the live task. The tracking ID goes through the recorder's
            // lookup, not a direct field read.
            this.TrackingUniqueID = Recording.BRASATECChangeRecorder2.GetTrackingUniqueID(t, trackingUidField);
        }

        public void UpdateUniqueIDs(int nativeUniqueID, string trackingUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;
            this.TrackingUniqueID = trackingUniqueID;
        }
        
        public override string ToString()
        {
            // Can be null while TrackingUniqueID has not been set.
            return this.TrackingUniqueID;
        }
    }
}
