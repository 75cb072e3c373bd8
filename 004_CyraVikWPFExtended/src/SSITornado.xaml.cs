/*
 * Draws a tornado chart on the shared SSIWPFChart base. The first row series is painted with
 * LeftSeriesColor and the others with RightSeriesColor. Changing MinimumYAxisLabelHeight runs
 * UpdateYAxisHeight. That method raises MinHeight whenever the available height would squeeze the
 * Y-axis labels below the minimum, so a surrounding BRASATECScrollViewer can scroll. Changing
 * either color property reruns ApplyColors over the current series.
 */
using CyraVik.WPF.Extended.SSICharts;
using LiveCharts;
using LiveCharts.Wpf;
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    public partial class SSITornado : SSIWPFChart
    {
        public SSITornado()
        {
            InitializeComponent();
        }
        public override SSIWPFChartType ChartType => SSIWPFChartType.Tornado;

        public static readonly DependencyProperty MinimumXAxisLabelWidthProperty =
            DependencyProperty.Register("MinimumXAxisLabelWidth", typeof(double), typeof(SSITornado), new PropertyMetadata(35.0, OnXAxisLayoutPropertyChanged));

        public static readonly DependencyProperty MinimumYAxisLabelHeightProperty =
            DependencyProperty.Register("MinimumYAxisLabelHeight", typeof(double), typeof(SSITornado), new PropertyMetadata(15.0, OnYAxisLayoutPropertyChanged));

        public static readonly DependencyProperty LeftSeriesColorProperty =
            DependencyProperty.Register("LeftSeriesColor", typeof(Brush), typeof(SSITornado), new PropertyMetadata(Brushes.Red, OnSeriesColorChanged));

        public static readonly DependencyProperty RightSeriesColorProperty =
            DependencyProperty.Register("RightSeriesColor", typeof(Brush), typeof(SSITornado), new PropertyMetadata(Brushes.Blue, OnSeriesColorChanged));

        public override double MinimumXAxisLabelWidth
        {
            get
            {
                return (double)GetValue(MinimumXAxisLabelWidthProperty);
            }
            set
            {
                SetValue(MinimumXAxisLabelWidthProperty, value);
            }
        }

        public double MinimumYAxisLabelHeight
        {
            get
            {
                return (double)GetValue(MinimumYAxisLabelHeightProperty);
            }
            set
            {
                SetValue(MinimumYAxisLabelHeightProperty, value);
            }
        }

        public static void OnYAxisLayoutPropertyChanged(
            DependencyObject d,
            DependencyPropertyChangedEventArgs e)
        {
            var control = d as SSITornado;
            control?.UpdateYAxisHeight();
        }

        /// <summary>
        /// Set to true only around the MinHeight writes in UpdateYAxisHeight. This lets other code
        /// in the assembly tell those writes apart from outside layout changes.
        /// </summary>
        internal bool IsChangingMinHeight;

        /// <summary>
        /// Does nothing in the designer, without an X axis, with no labels, or when the measured
        /// height is not positive.
        /// </summary>
        internal void UpdateYAxisHeight()
        {
            if (DesignerProperties.GetIsInDesignMode(this))
            {
                return;
            }
            if (this.DataSource?.AxisX == null)
            {
                return;
            }
            int labels = 0;

            // The bars run horizontally, so the category labels sit on AxisX but are stacked
            // vertically, and their count decides the required height.
            labels = this.DataSource.AxisX.Labels.Count();
            if (labels == 0)
            {
                return;
            }
            double height = this.ActualHeight;

            // Inside the scroll viewer, the viewport height is used instead of the chart's own
            // height, which grows once MinHeight is raised.
            if (this.Parent is BRASATECScrollViewer scv)
            {
                height = scv.ActualHeight;
            }
            if (height <= 0)
            {
                return;
            }
            // With height 300 and 30 labels, each label gets 10, which is below the default of 15,
            // so MinHeight becomes 450. With 10 labels, each gets 30, so MinHeight is reset to 0.
            double hLabel = height / labels;

            IsChangingMinHeight = true;
            if (hLabel < this.MinimumYAxisLabelHeight)
            {
                this.MinHeight = MinimumYAxisLabelHeight * labels;
            }
            else
            {
                this.MinHeight = 0;
            }
            IsChangingMinHeight = false;
        }

        /// <summary>
        /// Colors the given chart when it is an SSITornado, otherwise this one. RowSeries and
        /// StackedRowSeries are counted separately, so the first series of each type gets
        /// LeftSeriesColor. For example, three RowSeries become left, right, right. Other series
        /// types keep their fill.
        /// </summary>
        public override void ApplyColors(SSIWPFChart control = null)
        {
            var chart = control as SSITornado;
            if (chart == null)
            {
                chart = this;
            }
            if (chart.DataSource?.Series == null)
            {
                return;
            }
            SeriesCollection series = chart.DataSource.Series;
            var barSeriesCollection = series.OfType<RowSeries>().ToList();

            for (int i = 0; i < barSeriesCollection.Count; i++)
            {
                barSeriesCollection[i].Fill = i == 0 ? chart.LeftSeriesColor : chart.RightSeriesColor;
            }
            var stackedBarSeriesCollection = series.OfType<StackedRowSeries>().ToList();
            for (int i = 0; i < stackedBarSeriesCollection.Count; i++)
            {
                stackedBarSeriesCollection[i].Fill = i == 0 ? chart.LeftSeriesColor : chart.RightSeriesColor;
            }
        }

        public Brush LeftSeriesColor
        {
            get
            {
                return (Brush)GetValue(LeftSeriesColorProperty);
            }
            set
            {
                SetValue(LeftSeriesColorProperty, value);
            }
        }
        public Brush RightSeriesColor
        {
            get
            {
                return (Brush)GetValue(RightSeriesColorProperty);
            }
            set
            {
                SetValue(RightSeriesColorProperty, value);
            }
        }

        /// <summary>
        /// Either color change repaints all series of this chart, so the left and right brushes are
        /// always applied together.
        /// </summary>
        private static void OnSeriesColorChanged(
            DependencyObject d,
            DependencyPropertyChangedEventArgs e)
        {
            var chart = d as SSITornado;
            chart?.ApplyColors(null);
        }
    }
}
