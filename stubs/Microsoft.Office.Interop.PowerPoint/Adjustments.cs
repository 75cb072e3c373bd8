// Stands in for PowerPoint's Adjustments (Microsoft.Office.Interop.PowerPoint): the adjustment values of a stand-in shape.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using Newtonsoft.Json;

    [Guid("9149347C-5A91-11CF-8700-00AA0060263B")]
    [JsonObject(MemberSerialization.OptIn)]
    public class Adjustments
    {
        [JsonProperty] Dictionary<int, float> _values = new Dictionary<int, float>();

        /// <summary>
        /// In this stub, an index that was never set reads as 0 and any index can be written,
        /// whereas PowerPoint raises an error for an index outside the shape's adjustments.
        /// </summary>
        [DispId(0)]
        public float this[[In] int Index] { get => _values.TryGetValue(Index, out var v) ? v : 0; set => _values[Index] = value; }

        /// <summary>
        /// This stub returns the highest index written rather than the number of entries; in
        /// PowerPoint, Count is the shape's own number of adjustments.
        /// </summary>
        public int Count => _values.Count == 0 ? 0 : System.Linq.Enumerable.Max(_values.Keys);
    }
}
