/*
 * Timeline increment that carries start and finish dates and an increment type. One constructor
 * wraps an existing PowerPoint shape. CreateIncrement adds a rectangle at the given position and
 * size on the slide found by ID.
 */
using System;
using Microsoft.Office.Interop.PowerPoint;
using FentaLin.ShapeStyles;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineIncrement : BRASATECTimelineShape
    {
        public DateTime Start { get; set; }
        public DateTime Finish { get; set; }

        public TimelineIncrementType IncrementType { get; set; }
        public BRASATECTimelineIncrement()
        {

        }
        public BRASATECTimelineIncrement(Shape incrementShape)
        {
            Shape = incrementShape;
        }

        #region Methods
        public static BRASATECTimelineIncrement CreateIncrement(Presentation pres, int slideID, TimelineIncrementType incrementType, TimelineIncrementFormat incrementFormat, DateTime startDate, float left, float top, float width, float height, ShapeStyles.ShapeStyles shapeStyle)
        {
            // Nothing is drawn when pres is null or slideID is zero or negative.
            if (pres != null)
            {
                if (slideID > 0)
                {
                    // FindBySlideID looks the slide up by its persistent ID, not by its position,
                    // so reordering slides does not change the target.
                    var increment = pres.Slides.FindBySlideID(slideID).Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, left, top, width, height);
                    
                }
            }
            return null;
        }
        #endregion
    }
}
