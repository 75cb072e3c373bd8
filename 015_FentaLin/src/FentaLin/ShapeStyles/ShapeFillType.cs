/*
 * Names three shape fill kinds, explicitly numbered 0 to 2.
 */
namespace FentaLin.ShapeStyles
{
    #region ShapeFillType

    public enum ShapeFillType
    {
        None = 0,
        Solid = 1,
        Gradient = 2
    }

    #endregion ShapeFillType
}
