// Stands in for the LiveCharts chart library (namespaces LiveCharts and LiveCharts.Wpf; the real package is not served here): series, values and axis parts that hold what the code sets.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LiveCharts.Wpf;

namespace LiveCharts
{
    public enum StackMode { Values, Percentage }

    public class ChartValues<T> : ObservableCollection<T>
    {
        public ChartValues() { }
        public ChartValues(IEnumerable<T> values) : base(values) { }
    }

    public class SeriesCollection : ObservableCollection<Series>
    {
        public SeriesCollection() { }
        public SeriesCollection(params Series[] series) : base(series) { }
    }

    public class ChartPoint
    {
        public double X { get; set; }
        public double Y { get; set; }
    }
}

namespace LiveCharts.Wpf
{
    using System.Windows.Media;

    /// <summary>
    /// A plain data holder that keeps what is set and draws nothing, unlike LiveCharts, where a
    /// series is a WPF element that renders its values on the chart.
    /// </summary>
    public class Series
    {
        public string Title { get; set; }
        public IList Values { get; set; }
        public Brush Fill { get; set; }
        public Brush Stroke { get; set; }
        public Geometry PointGeometry { get; set; }
        public int ScalesXAt { get; set; }
        public int ScalesYAt { get; set; }
        public Func<ChartPoint, string> LabelPoint { get; set; }
    }

    public class ColumnSeries : Series { }
    public class LineSeries : Series { }
    public class RowSeries : Series { }
    public class StackedRowSeries : Series
    {
        public StackMode StackMode { get; set; }
    }

    public class Separator
    {
        public double Step { get; set; }
        public bool IsEnabled { get; set; }
    }

    public static class DefaultGeometries
    {
        public static readonly Geometry Circle = new EllipseGeometry(new System.Windows.Point(0, 0), 0.5, 0.5);
        public static readonly Geometry Square = new RectangleGeometry(new System.Windows.Rect(0, 0, 1, 1));
    }
}
