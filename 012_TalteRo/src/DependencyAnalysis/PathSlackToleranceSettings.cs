using Prism.Mvvm;
using System.ComponentModel;

namespace TalteRo.DependencyAnalysis
{ 
    /// <summary>
    /// Slack tolerance range for a path trace; the handler keeps Max never below Min after any
    /// property change.
    /// </summary>
    public class PathSlackToleranceSettings : BindableBase
    {
        private double _min;
        public double Min
        {
            get { return _min; }
            set { SetProperty(ref _min, value); }
        }
        private double _max;
        public double Max
        {
            get { return _max; }
            set { SetProperty(ref _max, value); }
        }

        public PathSlackToleranceSettings(double min, double max, string regPath)
        {
            // Subscribed before Max and Min are set so the first assignments already pass through
            // the Max-not-below-Min clamp. Min is set first, so Max is not clamped to the default Min.
            this.PropertyChanged += TraceSlackTolerance_PropertyChanged;
            Min = min;
            Max = max;
        }

        private void TraceSlackTolerance_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Max < Min)
            {
                // Raising Max here fires PropertyChanged again, but the second pass finds Max
                // equal to Min and stops.
                Max = Min;
            }
        }
    }
}
