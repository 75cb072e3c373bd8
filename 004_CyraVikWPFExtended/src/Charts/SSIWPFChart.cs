/*
 * Setting DataSource calls ApplyColors, which does nothing here and which subclasses override, and
 * then recomputes MinWidth. Changing MinimumXAxisLabelWidth recomputes MinWidth only. MinWidth is
 * the number of x axis labels times the width per label, so the control keeps room for every label
 * and scrolls or clips instead of squeezing them.
 */
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended.SSICharts
{
    public enum SSIWPFChartType { AdvancedHistogram, Tornado }

    /// <summary>
    /// Base of the chart controls: holds the chart data source, colours its series when the data
    /// changes and widens itself so each x axis label gets MinimumXAxisLabelWidth.
    /// </summary>
    public abstract class SSIWPFChart : UserControl
    {
        public abstract SSIWPFChartType ChartType { get; }

        public static readonly DependencyProperty DataSourceProperty = DependencyProperty.Register("DataSource", typeof(BRASATECChartDataSource), typeof(SSIWPFChart), new PropertyMetadata(null, OnDataSourceChanged));
        public BRASATECChartDataSource DataSource
        {
            get { return (BRASATECChartDataSource)GetValue(DataSourceProperty); }
            set { SetValue(DataSourceProperty, value); }
        }

        public static readonly DependencyProperty MinimumXAxisLabelWidthProperty = DependencyProperty.Register("MinimumXAxisLabelWidth", typeof(double), typeof(SSIWPFChart), new PropertyMetadata(0d, OnXAxisLayoutPropertyChanged));
        public virtual double MinimumXAxisLabelWidth
        {
            get { return (double)GetValue(MinimumXAxisLabelWidthProperty); }
            set { SetValue(MinimumXAxisLabelWidthProperty, value); }
        }

        /// <summary>
        /// The default does nothing. When a new data source arrives, the chart passes itself as
        /// control.
        /// </summary>
        public virtual void ApplyColors(SSIWPFChart control = null) { }

        private static void OnDataSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var chart = (SSIWPFChart)d;
            chart.ApplyColors(chart);
            chart.UpdateXAxisWidth();
        }

        public static void OnXAxisLayoutPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            (d as SSIWPFChart)?.UpdateXAxisWidth();
        }

        internal void UpdateXAxisWidth()
        {
            var labels = DataSource?.AxisX?.Labels;
            // For example, 12 labels at a MinimumXAxisLabelWidth of 40 give a MinWidth of 480. A
            // missing source, axis or label array gives 0, and so does the default label width of
            // 0.
            MinWidth = labels == null ? 0 : labels.Length * MinimumXAxisLabelWidth;
        }
    }
}
