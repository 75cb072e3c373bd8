/*
 * Bindable settings for one timeline row: whether to include the row, the increment type and
 * format, the increment height and the shape style. Each setter goes through Prism's SetProperty,
 * so PropertyChanged fires only when a value actually changes, and views can bind directly to
 * these properties.
 */
using Prism.Mvvm;
using FentaLin.ShapeStyles;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineRowSettings : BindableBase, ISSITimelineRowSettings
    {
        #region Fields

        private bool _includeRow;
        private TimelineIncrementType _incrementType;
        /// <summary>
        /// This is an enum, while the BRASATECTimelineRow constructor takes the format as a string,
        /// so moving settings into a row needs a conversion.
        /// </summary>
        private TimelineIncrementFormat _incrementFormat;
        private float _incrementHeight;
        private ShapeStyles.ShapeStyles _incrementShapeStyle;
        #endregion

        #region Properties
        public bool IncludeRow
        {
            get { return _includeRow; }
            set { SetProperty(ref _includeRow, value); }
        }

        public TimelineIncrementType IncrementType
        {
            get { return _incrementType; }
            set { SetProperty(ref _incrementType, value); }
        }

        public TimelineIncrementFormat IncrementFormat
        {
            get { return _incrementFormat; }
            set { SetProperty(ref _incrementFormat, value); }
        }

        public float IncrementHeight
        {
            get { return _incrementHeight; }
            set { SetProperty(ref _incrementHeight, value); }
        }

        public ShapeStyles.ShapeStyles IncrementShapeStyle
        {
            get { return _incrementShapeStyle; }
            set { SetProperty(ref _incrementShapeStyle, value); }
        }
        #endregion
    }
}
