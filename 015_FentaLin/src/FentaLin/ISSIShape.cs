/*
 * Defines the members every placed shape exposes: an ID, the PowerPoint interop Shape, its
 * ShapeDesign, and a read-only BRASATECShapeType that tells the kinds apart.
 */
using PPT = Microsoft.Office.Interop.PowerPoint;
using BRASATECShapeStyles = FentaLin.ShapeStyles;

namespace FentaLin
{
    #region ISSIShape

    public interface ISSIShape
    {
        #region Properties

        int ID { get; set; }

        PPT.Shape Shape { get; set; }

        ShapeDesign ShapeStyle { get; set; }

        BRASATECShapeType BRASATECShapeType { get; }

        #endregion Properties
    }

    #endregion ISSIShape
}
