/*
 * Lists the five shape kinds that an ISSIShape reports through its read-only BRASATECShapeType
 * property.
 */
using BRASATECShapeStyles = FentaLin.ShapeStyles;

namespace FentaLin
{
    public enum BRASATECShapeType
    {
        TimelineShape,
        TaskShape,
        LegendShape,
        SwimlaneShape,
        StatusLineShape,
    }
}
