using System;
using PPT = Microsoft.Office.Interop.PowerPoint;
using BRASATECShapeStyles = FentaLin.ShapeStyles;


namespace FentaLin.Timeline
{
    #region ISSITimelineShape

    /// <summary>
    /// Adds a Type so increment and gridline shapes can be told apart beyond the BRASATECShapeType
    /// they share.
    /// </summary>
    public interface ISSITimelineShape : ISSIShape
    {
        #region Properties

        TimelineShapeType Type { get; }

        #endregion Properties
    }

    #endregion ISSITimelineShape
}

namespace FentaLin
{
    #region TimelineShapeType

    /// <summary>
    /// Implicit values 0 and 1.
    /// </summary>
    public enum TimelineShapeType
    {
        Increment,
        Gridline,
    }

    #endregion TimelineShapeType
}
