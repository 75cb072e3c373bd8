/*
 * Lists every shape style in one enum numbered 1 to 14: rectangles at 1–2, shapes with a bar at
 * 3–7 and single shapes at 8–14. These are the same numbers TaskAndSummaryShapeStyle,
 * GroupedShapeStyle and MilestoneShapeStyle use.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace FentaLin
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum ShapeStyle
    {
        /// <summary>
        /// The explicit 1 leaves 0 without a member, so a default-initialised ShapeStyle holds a
        /// value with no name. Later members count up from here, so DownArrow ends at 14.
        /// </summary>
        [Description("Rectangle")]
        Rectangle = 1,        
        [Description("Rounded Rectangle")]
        RoundedRectangle,
        [Description("Circles W/Bar")]
        CirclesWithBar,
        [Description("Diamonds W/Bar")]
        DiamondsWithBar,
        [Description("Triangles W/Bar")]
        TrianglesWithBar,
        [Description("Arrows W/Bar")]
        ArrowsWithBar,
        [Description("Stars W/Bar")]
        StarsWithBar,
        [Description("Diamond")]
        Diamond,
        [Description("Star")]
        Star,
        [Description("Up Triangle")]
        UpTriangle,
        [Description("Down Triangle")]
        DownTriangle,
        [Description("Circle")]
        Circle,
        [Description("Up Arrow")]
        UpArrow,
        [Description("Down Arrow")]
        DownArrow
    }
}
