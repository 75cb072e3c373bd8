/*
 * Abstract base for a tracked project resource. Derived types supply the string tracking ID, the
 * integer native ID, the data sheet entity type, and an UpdateUniqueIDs that receives both IDs
 * together.
 */
namespace TalteRo.ChangeTracking.Resources
{
    public abstract class TrackedPrjResource : TrackedChange, ITrackedPrjTopLevelItem, IHasTrackingUID, IHasNativeUID, ITrackedChange, ITrackedPrjDataSheetRecord
    {
        public abstract string TrackingUniqueID { get; set; }
        public abstract int NativeUniqueID { get; set; }
        public abstract DataSheetRecordEntity EntityType { get; }

        public abstract void UpdateUniqueIDs(int nativeUniqueID, string trackingUniqueID);
    }
}
