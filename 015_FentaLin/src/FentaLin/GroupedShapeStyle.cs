/*
 * Lists the styles that combine shapes with a bar. They are numbered 3 to 7, so each value equals
 * the same-named member of ShapeStyle and of TaskAndSummaryShapeStyle, and a cast through int
 * keeps the meaning.
 */
using System.ComponentModel;


namespace FentaLin
{
    public enum GroupedShapeStyle
    {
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
