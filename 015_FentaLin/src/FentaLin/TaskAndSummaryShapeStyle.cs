/*
 * Lists the rectangle styles and the styles with a bar, numbered 1 to 7. Each value equals the
 * same-named ShapeStyle member, and GroupedShapeStyle repeats values 3 to 7.
 */
using System.ComponentModel;


namespace FentaLin
{
    public enum TaskAndSummaryShapeStyle
    {
        [Description("Rectangle")]
        Rectangle = 1,
        [Description("Rounded Rectangle")]
        RoundedRectangle = 2,
        [Description("Circles W/Bar")]
        CirclesWithBar = 3,
        [Description("Diamonds W/Bar")]
        DiamondsWithBar = 4,
        [Description("Triangles W/Bar")]
        TrianglesWithBar = 5,
        [Description("Arrows W/Bar")]
        ArrowsWithBar = 6,
        [Description("Stars W/Bar")]
        StarsWithBar = 7,
    }
}
