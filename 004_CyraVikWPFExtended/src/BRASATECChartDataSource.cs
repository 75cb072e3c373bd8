/*
 * Holds the axes and series that a chart binds to, raising property-change notifications through
 * BindableBase. The two factory methods take axis definitions, such as those built by the axis
 * factory methods, and collect each axis's Data series into one SeriesCollection.
 */
using LiveCharts;
using Prism.Mvvm;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Represents a data source for chart controls.
    /// Defines the axes and the series data. All objects are 
    /// notifying when edited.
    /// </summary>
    public class BRASATECChartDataSource : BindableBase
    {
        private BRASATECAxisDefinition axisX;
        private BRASATECAxisDefinition axisLeft;
        private BRASATECAxisDefinition axisRight;
        private SeriesCollection series;

        public BRASATECAxisDefinition AxisX
        {
            get => axisX;
            set => SetProperty(ref axisX, value);
        }
        public BRASATECAxisDefinition AxisLeft
        {
            get => axisLeft;
            set => SetProperty(ref axisLeft, value);
        }

        public BRASATECAxisDefinition AxisRight
        {
            get => axisRight;
            set => SetProperty(ref axisRight, value);
        }

        public SeriesCollection Series
        {
            get => series;
            set => SetProperty(ref series, value);
        }

        /// <summary>
        /// Two-axis form: the collection holds the left series first, then the right series. Each
        /// definition's Data must already be set, because it is read directly.
        /// </summary>
        public static BRASATECChartDataSource NewFromAxesDefinitions(BRASATECAxisDefinition x, BRASATECAxisDefinition yLeft, BRASATECAxisDefinition yRight) // SCATTER MODE
        {
            BRASATECChartDataSource dataSource = new BRASATECChartDataSource() { AxisX = x, AxisLeft = yLeft, AxisRight = yRight };
            dataSource.Series = new SeriesCollection()
            {
                yLeft.Data, yRight.Data
            };
            return dataSource;
        }

        /// <summary>
        /// Single-axis form: AxisRight stays null and the collection holds only the left axis's
        /// series.
        /// </summary>
        public static BRASATECChartDataSource NewFromAxesDefinitions(BRASATECAxisDefinition x, BRASATECAxisDefinition y) // SIMPLE MODE
        {
            BRASATECChartDataSource dataSource = new BRASATECChartDataSource() { AxisX = x, AxisLeft = y};
            dataSource.Series = new SeriesCollection()
            {
                 y.Data
            };
            return dataSource;
        }
    }
}
