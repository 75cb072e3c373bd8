/*
 * Slide shape for a scheduled task, adding start and finish dates, linked IDs, matching and code
 * fields and a plane number to the base shape.
 */
using System;
using System.Collections.Generic;

namespace FentaLin
{
    public class BRASATECTaskShape : BRASATECShape, ISSIShape
    {
        public DateTime Start { get; set; }
        public DateTime Finish { get; set; }
        /// <summary>
        /// The constructor does not create this list, so it stays null until a caller assigns one.
        /// </summary>
        public List<int> LinkedUIDs { get; set; }
        public string MatchField { get; set; }
        public string CodeField { get; set; }
        public string LegendMatchType { get; set; }
        public int PlaneNumber { get; set; }
        public BRASATECTaskShape()
        {
        }
    }
}
