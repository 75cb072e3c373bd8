/*
 * Lists the single-shape styles, numbered 8 to 14. Each value equals the same-named ShapeStyle
 * member, so converting between the two enums through int lands on the matching style.
 */
using System.ComponentModel;


namespace FentaLin
{
    public enum MilestoneShapeStyle
    {
        [Description("Diamond")]
        Diamond = 8,
        [Description("Star")]
        Star = 9,
        [Description("Up Triangle")]
        UpTriangle = 10,
        [Description("Down Triangle")]
        DownTriangle = 11,
        [Description("Circle")]
        Circle = 12,
        [Description("Up Arrow")]
        UpArrow = 13,
        [Description("Down Arrow")]
        DownArrow = 14, 
    }
}
