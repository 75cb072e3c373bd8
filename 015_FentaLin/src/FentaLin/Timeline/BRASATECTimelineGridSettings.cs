/*
 * Bindable grid settings whose setters go through Prism's SetProperty. SetProperty stores the new
 * value and raises PropertyChanged only when it differs from the current one, so bound views
 * update without redundant notifications.
 */
using Prism.Mvvm;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineGridSettings : BindableBase, ISSITimelineGridSettings
    {
        #region Fields

        private bool _hasGrid;
        private float _gridHeight;
        private int _gridlineColorRGB;
        private GridlineFrequency _frequency;
        #endregion
        public bool HasGrid
        {
            get { return _hasGrid; }
            set { SetProperty(ref _hasGrid, value); }
        }

        public float GridHeight
        {
            get { return _gridHeight; }
            set { SetProperty(ref _gridHeight, value); }
        }

        public int GridlineColorRGB
        {
            get { return _gridlineColorRGB; }
            set { SetProperty(ref _gridlineColorRGB, value); }
        }

        public GridlineFrequency Frequency
        {
            get { return _frequency; }
            set { SetProperty(ref _frequency, value); }
        }
    }
}
