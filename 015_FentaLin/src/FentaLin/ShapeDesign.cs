/*
 * Lists 17 shape designs, numbered implicitly from 0. The numbers do not match ShapeStyle:
 * Rectangle is 0 here but 1 there.
 */
namespace FentaLin
{
    public enum ShapeDesign
    {
        Rectangle,
        RoundedRectangle,
        CirclesWBar,
        DiamondsWBar,
        UpTrianglesWBar,
        DownTrianglesWBar,
        UpArrowsWBar,
        DownArrowsWBar,
        StarsWBar,
        Diamond,
        Star,
        UpTriangle,
        DownTriangle,
        UpArrow,
        DownArrow,
        Circle,
        Line,
    }
}
