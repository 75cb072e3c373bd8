/*
 * Lists six text alignments, explicitly numbered 0 to 5.
 */
using CyraVik.Common.TextServices;


namespace FentaLin
{
    public enum ShapeTextAlignment
    {
        Center = 0,
        Left = 1,
        Right = 2,
        Top = 3,
        Bottom = 4,
        Auto = 5
    }
}
