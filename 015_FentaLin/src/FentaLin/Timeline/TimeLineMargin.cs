/*
 * Mutable value type holding left, right and top margins. Rows subtract the left and right margins
 * from the slide width.
 */
namespace FentaLin.Timeline
{
    public struct TimelineMargin
    {
        public float Left;
        public float Right;
        public float Top;
        public TimelineMargin(float left, float right, float top)
        {
            Left = left;
            Right = right;
            Top = top;
        }
    }
}
