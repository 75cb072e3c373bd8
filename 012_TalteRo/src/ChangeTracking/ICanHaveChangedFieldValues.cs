/*
 * Gives a tracked change a set of changed field values keyed by int, serialized through a custom
 * dictionary converter.
 */
using Newtonsoft.Json;
using TalteRo.ChangeTracking.JsonConversion;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking
{
    public interface ICanHaveChangedFieldValues<T> : ITrackedChange
        where T : ITrackedPrjDataSheetRecord
    {
        [JsonConverter(typeof(ChangedTaskFieldValuesDictionaryConverter))]
        Dictionary<int, ChangedFieldValue<T>> ChangedFieldValues { get; set; }
    }
}
