/*
 * Base for task records derived from TrackedChange, with the same ID members and task entity as
 * AcceptableTrackedPrjTask. It also hosts the factory that builds the matching task record from a
 * live task and a change type.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Tasks
{
    public abstract class TrackedPrjTask : TrackedChange, ITrackedPrjTask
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

        [JsonIgnore]
        public DataSheetRecordEntity EntityType
        {
            get
            {
                return DataSheetRecordEntity.Task;
            }
        }

        public override string ToString()
        {
            return this.TrackingUniqueID;
        }

        public void ChangeTaskInfo(Task t, PjField trackingUidField)
        {
            this.NativeUniqueID = t.UniqueID;
            this.TrackingUniqueID = Recording.BRASATECChangeRecorder2.GetTrackingUniqueID(t, trackingUidField);
        }

        public void UpdateUniqueIDs(int nativeUniqueID, string trackingUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;
            this.TrackingUniqueID = trackingUniqueID;
        }
        
        /// <summary>
        /// Changed and Deleted records take the tracking ID straight from the task field. Added
        /// records ignore that field for their own ID and get a new GUID in their constructor. Any
        /// other change type returns null, so callers receive null rather than an exception.
        /// </summary>
        internal static ITrackedPrjTask FromTask(Task t, PjField trackingUidField, TrackedChangeType changeType)
        {
            ITrackedPrjTask tt = null;
            switch (changeType)
            {
                case TrackedChangeType.Changed:
                    tt = new ChangedPrjTask(t.UniqueID, t.GetField(trackingUidField));
                    break;
                case TrackedChangeType.Added:
                    tt = new AddedPrjTask(t, trackingUidField);
                    break;
                case TrackedChangeType.Deleted:
                    tt = new DeletedPrjTask(t.UniqueID, t.GetField(trackingUidField));
                    break;
            }

            return tt;
        }
    }
}
