/*
 * Timeline gridline shape; the second constructor wraps an existing PowerPoint shape by assigning
 * it to Shape.
 */
using Microsoft.Office.Interop.PowerPoint;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineGridline : BRASATECTimelineShape
    {
        public BRASATECTimelineGridline()
        {

        }
        public BRASATECTimelineGridline(Shape gridlineShape)
        {
            Shape = gridlineShape;
        }
    }
}
