/*
 * A timeline shape whose Type is fixed to Increment in the constructor and cannot change
 * afterwards, because the field is readonly.
 */
namespace FentaLin.Timeline
{
    public class BRASATECTimelineShape : BRASATECShape, ISSITimelineShape
    {
        private readonly TimelineShapeType _timelineShapeType;
        public TimelineShapeType Type { get => _timelineShapeType; }
        public BRASATECTimelineShape()
        {
            _timelineShapeType = TimelineShapeType.Increment;
        }
    }
}
