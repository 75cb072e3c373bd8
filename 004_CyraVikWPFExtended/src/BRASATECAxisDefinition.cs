using LiveCharts;
using LiveCharts.Wpf;
using System;
using System.Linq;
using System.Windows.Media;
using Prism.Mvvm;


namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// AxisDefinition class is meant to act as a datacontext
    /// within a <see cref="BRASATECChart"/>
    /// <para>Lots of the time, it just wraps around an 
    /// existing <see cref="LiveCharts"/> or <see cref="Series"/>
    /// control.</para>
    /// </summary>
    public class BRASATECAxisDefinition : BindableBase
    {
        /// <summary>
        /// Holds the chart series this axis scales; only the builders that take a series set it,
        /// the label-based ones leave it null.
        /// </summary>
        public Series Data
        {
            get => data;
            set => SetProperty(ref data,value);
        }

        /// <summary>
        /// Category labels for a discrete axis, one per data item in the same order as the data
        /// array.
        /// </summary>
        public string[] Labels
        {
            get => labels;
            set => SetProperty(ref labels, value);
        }

        /// <summary>
        /// Generates an axis for the left side
        /// if tornado chart
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="data"></param>
        /// <param name="title"></param>
        /// <returns></returns>
        public static BRASATECAxisDefinition CreateTornadoChartYAxis<T>(T[] data, string title, Func<T,string> labelConverter = null)
        {
            // Labels come from the converter when given, otherwise from ToString on each item, so
            // a null item throws here.
            BRASATECAxisDefinition ax = new BRASATECAxisDefinition();

            if (labelConverter != null)
            {
                ax.Labels = (from x in data.ToList() select labelConverter(x)).ToArray();
            }
            else
            {
                ax.Labels = (from x in data select x.ToString()).ToArray();
            }

            ax.Title = title;

            // A step of 1 shows a separator at every category, so each label gets its own row.
            ax.Separator = new Separator() { Step = 1 };
            ax.Separator.IsEnabled = true;

            return ax;
        }

        public int Rotation
        {
            get => rotation;
            set => SetProperty(ref rotation, value);
        }

        public Separator Separator
        {
            get => separator;
            set => SetProperty(ref separator, value);
        }

        /// <summary>
        /// Converts the series data into a tornado x-axis.
        /// Watch out: the max value for this discrete axis definition
        /// is stored only here, as the actual series data will store them
        /// as negative on the left, positive on the right hand side
        /// (see usage in chart XAML code)
        /// </summary>
        /// <param name="axisSeries">Series type used for the axis. 0 = left = negative values
        /// 1 = right = positive values</param>
        /// <param name="max">Maximum value for this axis.</param>
        /// <returns></returns>
        public static BRASATECAxisDefinition CreateTornadoChartXAxis(StackedRowSeries axisSeries, int max, int stepSize = 1)
        {
            // Both scale indices are 0, so this series is measured against the first X and first Y
            // axis of the chart.
            axisSeries.ScalesXAt = 0;
            axisSeries.ScalesYAt = 0;
            // Values mode stacks the raw values, which lets negative left-side values and positive
            // right-side values meet at zero.
            axisSeries.StackMode = StackMode.Values;

            BRASATECAxisDefinition ax = new BRASATECAxisDefinition();
            ax.Data = axisSeries;
            // The range is symmetric around zero: max 50 gives -50 to 50, so both sides of the
            // tornado share one scale.
            ax.MinValue = -max;
            ax.MaxValue = max;

            ax.Title = axisSeries.Title;

            ax.Separator = new Separator() { Step = stepSize };
            ax.Separator.IsEnabled = true;

            return ax;
        }

        /// <summary>
        /// Extracts labels from the provided data by converting
        /// each item to a string with the labelConverter.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="data"></param>
        /// <param name="title"></param>
        /// <param name="rotationAngle"></param>
        /// <param name="labelConverter"></param>
        /// <returns></returns>
        public static BRASATECAxisDefinition CreateXAxisFromData<T>(T[] data, string title, int rotationAngle, Func<T,string> labelConverter)
        {
            BRASATECAxisDefinition ax = new BRASATECAxisDefinition();
            ax.Rotation = rotationAngle;
            // The converter is required here; passing null throws as soon as the first item is
            // converted.
            ax.Labels = (from x in data.ToList() select labelConverter(x)).ToArray();
            ax.Title = title;
            ax.Separator = new Separator() { Step = 1 };
            ax.Separator.IsEnabled = true;

            return ax;
        }      

        /// <summary>
        /// Generates a standard linear axis based on a <see cref="LiveCharts.Wpf.ColumnSeries"/> object.
        /// </summary>
        /// <param name="axisSeries">Axis series to apply to the YAxis</param>
        /// <param name="min"></param>
        /// <param name="max"></param>
        /// <param name="stepSize">Default is 1 (chart offers no step for numeric types)</param>
        /// <returns>A linear axis to plot y values</returns>
        public static BRASATECAxisDefinition CreateYLeftAxisFromData(ColumnSeries axisSeries, int min, int max, int stepSize = 1) // default stepsize
        {
            // Index 1 binds the columns to the second Y axis, so the chart must define at least
            // two Y axes.
            axisSeries.ScalesYAt = 1;
            axisSeries.PointGeometry = DefaultGeometries.Square;
            BRASATECAxisDefinition ax = new BRASATECAxisDefinition();
            ax.Data = axisSeries;
            ax.MinValue = min;
            ax.MaxValue = max;

            ax.Title = axisSeries.Title;

            ax.Separator = new Separator() { Step = stepSize };
            // Separators stay off on this axis, while the right axis keeps them on to draw the
            // grid.
            ax.Separator.IsEnabled = false;

            return ax;
        }

        /// <summary>
        /// Builds the right Y axis for a line series, with a default separator step of 10 instead
        /// of 1.
        /// </summary>
        public static BRASATECAxisDefinition CreateYRightAxisFromData(LineSeries axisSeries, int min, int max, int stepSize = 10) // default stepsize
        {
            // A transparent fill leaves only the line and its circle points drawn, with no shaded
            // area below.
            axisSeries.Fill = Brushes.Transparent;
            axisSeries.PointGeometry = DefaultGeometries.Circle;
            BRASATECAxisDefinition ax = new BRASATECAxisDefinition();
            ax.Data = axisSeries;
            ax.MinValue = min;
            ax.MaxValue = max;

            ax.Title = axisSeries.Title;

            ax.Separator = new Separator() { Step = stepSize };
            ax.Separator.IsEnabled = true;

            return ax;
        }

        /// <summary>
        /// Bounds are integers, so fractional axis limits cannot be expressed.
        /// </summary>
        public int MaxValue
        {
            get => maxValue;
            set => SetProperty(ref maxValue, value);
        }

        public int MinValue
        {
            get => minValue;
            set => SetProperty(ref minValue, value);
        }
        public Func<double, string> LabelFormatter
        {
            get => labelFormatter;
            set => SetProperty(ref labelFormatter, value);
        }
        public string Title
        {
            get => title;
            set => SetProperty(ref title, value);
        }

        private Series data;
        private string[] labels;
        private int rotation;
        private Separator separator;
        private string title;
        private int maxValue;
        private int minValue;
        private Func<double, string> labelFormatter;
    }

}
