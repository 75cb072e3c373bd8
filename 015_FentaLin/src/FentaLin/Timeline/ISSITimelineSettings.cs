/*
 * Groups the settings for a whole timeline: start and finish dates, margin, bevel and shadow
 * flags, one gridline settings object and five row settings objects. Rows are fixed slots
 * Row1Settings to Row5Settings rather than a collection, so a sixth row needs a new property.
 */
using System;
using PPT = Microsoft.Office.Interop.PowerPoint;
using BRASATECShapeStyles = FentaLin.ShapeStyles;
using FentaLin.Timeline;

namespace FentaLin.Timeline
{
    #region ISSITimelineSettings

    public interface ISSITimelineSettings
    {
        #region Properties

        bool Add3DBevel { get; set; }

        bool AddShadow { get; set; }

        ISSITimelineGridSettings GridlineSettings { get; set; }

        TimelineMargin Margin { get; set; }

        ISSITimelineRowSettings Row1Settings { get; set; }

        ISSITimelineRowSettings Row2Settings { get; set; }

        ISSITimelineRowSettings Row3Settings { get; set; }

        ISSITimelineRowSettings Row4Settings { get; set; }

        ISSITimelineRowSettings Row5Settings { get; set; }

        DateTime TimelineFinish { get; set; }

        DateTime TimelineStart { get; set; }

        #endregion Properties
    }

    #endregion ISSITimelineSettings
}
