/*
 * Links a change to its parent record; Parent is neither written to nor read from JSON.
 */
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking
{
    public interface IChildTrackedChange<T>
        where T : ITrackedPrjDataSheetRecord
    {
        [JsonIgnore]
        T Parent { get; set; }
    }
}
