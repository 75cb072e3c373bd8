/*
 * Adds a string tracking ID beside the native ID; UpdateUniqueIDs replaces both in one call.
 */
using TalteRo.ChangeTracking.JsonConversion;

namespace TalteRo.ChangeTracking
{
    public interface IHasTrackingUID : IHasNativeUID
    {
        [JsonDictionaryKey]
        string TrackingUniqueID { get; }
        void UpdateUniqueIDs(int nativeUniqueID, string trackingUniqueID);
    }
}
