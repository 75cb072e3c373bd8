using LiveCharts;
using LiveCharts.Wpf;
using CyraVik.WPF.Extended.SSICharts;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// A WPF Advanced Histogram Chart control.
    /// </summary>
    public class SSIAdvancedHistogram : SSIWPFChart
    {
        /// <summary>
        /// Gets the ChartType property.
        /// </summary>
        public override SSIWPFChartType ChartType
        {
            get { return SSIWPFChartType.AdvancedHistogram; }
        }

        /// <summary>
        /// The PercentInLabelInsideToolTip DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty PercentInLabelInsideToolTipProperty = DependencyProperty.Register("PercentInLabelInsideToolTip", typeof(bool), typeof(SSIAdvancedHistogram), new PropertyMetadata(false));
        /// <summary>
        /// Gets or sets the boolean value for showing the percent in the tooltip label.
        /// </summary>
        public bool PercentInLabelInsideToolTip
        {
            get { return (bool)GetValue(PercentInLabelInsideToolTipProperty); }
            set { SetValue(PercentInLabelInsideToolTipProperty, value); }
        }

        /// <summary>
        /// Applies the colors for the chart series.
        /// </summary>
        /// <param name="control">The SSIWPFChart control.</param>
        public override void ApplyColors(SSIWPFChart control = null)
        {
            // A null control, or one of another chart type, falls back to this instance, so
            // calling this with no argument colours this chart.
            SSIAdvancedHistogram instanceControl = control as SSIAdvancedHistogram;

            if (instanceControl == null)
            {
                instanceControl = this;
            }

            // DataSource must be set before this is called, since it is dereferenced without a
            // null check.
            SeriesCollection series = instanceControl.DataSource.Series;

            // Only the first line series and the first column series are coloured; any further
            // series of either kind keep their own brushes.
            LineSeries line = series.FirstOrDefault(x => x is LineSeries) as LineSeries;

            // A missing line series is skipped.
            if (line != null)
            {
                line.Stroke = instanceControl.LineSeriesColor;
            }

            // A missing column series is skipped.
            ColumnSeries bar = series.FirstOrDefault(x => x is ColumnSeries) as ColumnSeries;

            if (bar != null)
            {
                bar.Fill = instanceControl.ColumnSeriesColor;
            }
        }

        /// <summary>
        /// The LineSeriesColor DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty LineSeriesColorProperty = DependencyProperty.Register("LineSeriesColor", typeof(Brush), typeof(SSIAdvancedHistogram), new PropertyMetadata(Brushes.Red));
        /// <summary>
        /// Gets or sets the LineSeriesColor type.
        /// </summary>
        public Brush LineSeriesColor
        {
            get { return (Brush)GetValue(LineSeriesColorProperty); }
            set { SetValue(LineSeriesColorProperty, value); }
        }

        /// <summary>
        /// The ColumnSeriesColor DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty ColumnSeriesColorProperty = DependencyProperty.Register("ColumnSeriesColor", typeof(Brush), typeof(SSIAdvancedHistogram), new PropertyMetadata(Brushes.Blue));
        /// <summary>
        /// Gets or sets the ColumnSeriesColor type.
        /// </summary>
        public Brush ColumnSeriesColor
        {
            get { return (Brush)GetValue(ColumnSeriesColorProperty); }
            set { SetValue(ColumnSeriesColorProperty, value); }
        }

        /// <summary>
        /// The MinimumXAxisLabelWidth DependencyProperty.
        /// </summary>
        public new static readonly DependencyProperty MinimumXAxisLabelWidthProperty = DependencyProperty.Register("MinimumXAxisLabelWidth", typeof(double), typeof(SSIAdvancedHistogram), new PropertyMetadata(18d, SSIWPFChart.OnXAxisLayoutPropertyChanged));
        /// <summary>
        /// Gets or sets the minimum width for the x axis labels.
        /// </summary>
        public override double MinimumXAxisLabelWidth
        {
            get { return (double)GetValue(MinimumXAxisLabelWidthProperty); }
            set { SetValue(MinimumXAxisLabelWidthProperty, value); }
        }
    }
}
