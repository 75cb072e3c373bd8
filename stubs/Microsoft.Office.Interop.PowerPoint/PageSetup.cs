// Stands in for PowerPoint's PageSetup (Microsoft.Office.Interop.PowerPoint): the slide size of a stand-in presentation.
using System;
using System.Runtime.InteropServices;
using Newtonsoft.Json;

namespace Microsoft.Office.Interop.PowerPoint
{
    [Guid("91493466-5A91-11CF-8700-00AA0060263B")]
    [JsonObject(MemberSerialization.OptIn)]
    public class PageSetup
    {
        /// <summary>
        /// The width is in points; DispId 2005 must match PowerPoint's dispatch id.
        /// </summary>
        [DispId(2005), JsonProperty]
        public float SlideWidth { get; set; } = 960;

        [JsonProperty]
        public float SlideHeight { get; set; } = 540;
    }
}
