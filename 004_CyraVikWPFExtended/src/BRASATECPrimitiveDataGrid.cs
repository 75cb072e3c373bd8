/*
 * A lightweight grid control whose data is column-major: DataSourceColumns holds columns, each
 * with its own collection of cell records. The extension methods append a row by adding one record
 * to every column. Rows are built by position from string arrays, by header name from key/value
 * tuples, or in bulk; in bulk, records are built on the calling thread and handed to the main
 * window's dispatcher. The control's dependency properties carry sizing, padding and brush
 * settings, and its Theme callback swaps the Style between resources named after the runtime type.
 */
using CyraVik.WPF.Extended.BRASATECPrimitiveDataGridModels;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

using System.Windows.Threading;
using CyraVik.WPF.Extensions;
using CyraVik.WPF.Core;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// These are row-appending helpers for a grid's column collection. Each call adds the same
    /// number of records to every column, so columns that start with equal lengths keep equal
    /// lengths.
    /// </summary>
    public static class BRASATECPrimitiveDataGridExtension
    {
        /// <summary>
        /// Appends one row by position: the column at index i gets data[i], and columns past the
        /// end of data get an empty string. Example: data {"A","B"} with three columns adds "A",
        /// "B" and "". Array elements beyond the column count are ignored.
        /// </summary>
        public static void AddNew(this BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> itemsSource, string[] data, Func<String, IDataColumnRecord> converter = null)
        {
            if (data == null)
                throw new ArgumentNullException("itemsSource");

            if (itemsSource == null)
                throw new ArgumentNullException("itemsSource");

            foreach (var col in itemsSource)
            {
                // IndexOf returns the first occurrence, so a column instance listed twice reads
                // the same element both times.
                var i = itemsSource.IndexOf(col);
                var value = string.Empty;

                if (i < data.Length)
                    value = data[i];

                if (col.Records == null)
                {
                    col.Records = new BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord>();
                }

                // When a converter is given, it builds each cell record from its string; otherwise
                // a plain DataColumnRecord wraps the string.
                if (converter != null)
                {
                    col.Records.Add(converter.Invoke(value));
                }
                else
                {
                    col.Records.Add(new DataColumnRecord { Value = value });
                }
            }
        }
        /// <summary>
        /// Appends many rows at once, column by column. For each column it takes the matching
        /// element of every row, padding short rows with an empty string, and builds all records
        /// synchronously. It then queues a single AddRange per column on the main window's
        /// dispatcher at Render priority. The method returns before those adds run, so Records does
        /// not yet hold the new rows on return. Application.Current.MainWindow must be set, or the
        /// dispatch throws.
        /// </summary>
        public static void AddLarge(this BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> itemsSource, List<string[]> entireSource, Func<String, IDataColumnRecord> converter = null)
        {
            if (entireSource == null)
                throw new ArgumentNullException("itemsSource");

            if (itemsSource == null)
                throw new ArgumentNullException("itemsSource");


            foreach (var col in itemsSource)
            {
                // Each column gets a new list, captured by that column's queued delegate, so each
                // queued add carries only its own records.
                List<IDataColumnRecord> DataColumnRecords = new List<IDataColumnRecord>();
                var i = itemsSource.IndexOf(col);
                // Example: rows {"a","b"} and {"c"} give column 0 the values a and c, and column 1
                // the values b and "".
                List<String> values = entireSource.Select(x => i < x.Length ? x[i] : string.Empty).ToList();



                if (col.Records == null)
                {
                    col.Records = new BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord>();
                }

                // The converter runs on the calling thread for every value. Only the collection
                // change is marshalled, so code observing Records sees the new rows on the main
                // window's dispatcher thread.
                if (converter != null)
                {
                    values.ForEach(x =>
                    {
                        DataColumnRecords.Add(converter.Invoke(x));
                    });

                    System.Windows.Application.Current.MainWindow.Dispatcher.InvokeAsync(() =>
                    {
                        col.Records.AddRange(DataColumnRecords);
                    }, DispatcherPriority.Render);
                }
                else
                {
                    values.ForEach(x =>
                    {
                        DataColumnRecords.Add(new DataColumnRecord { Value = x });
                    });

                    System.Windows.Application.Current.MainWindow.Dispatcher.InvokeAsync(() =>
                    {
                        col.Records.AddRange(DataColumnRecords);
                    }, DispatcherPriority.Render);
                }
            }
        }
        /// <summary>
        /// Appends one row by header name. Each column takes Item2 of the first tuple whose Item1
        /// equals its Header, ignoring case under the invariant culture; columns with no match get
        /// an empty string. Example: ("name","X") fills a column headed "Name" with X. Tuples that
        /// name no column are ignored.
        /// </summary>
        public static void AddNew(this BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> itemsSource, Tuple<string, string>[] data, Func<String, IDataColumnRecord> converter = null)
        {
            if (data == null)
                throw new ArgumentNullException("itemsSource");

            if (itemsSource == null)
                throw new ArgumentNullException("itemsSource");
            foreach (var col in itemsSource)
            {
                var valueTuple = data.FirstOrDefault(x => x.Item1.Equals(col.Header, StringComparison.InvariantCultureIgnoreCase));

                var value = string.Empty;
                if (valueTuple != null)
                    value = valueTuple.Item2;

                if(col.Records == null)
                {
                    col.Records = new BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord>();
                }

                if (converter != null)
                {
                    col.Records.Add(converter.Invoke(value));
                }
                else
                {
                    col.Records.Add(new DataColumnRecord { Value = value });
                }
            }
        }
    }

    /// <summary>
    /// Its look comes from the Style assigned in the constructor and by the Theme callback.
    /// </summary>
    public class BRASATECPrimitiveDataGrid : Control, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(Boolean), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(true));

        public static readonly DependencyProperty ColumnHeaderHeightProperty = DependencyProperty.Register("ColumnHeaderHeight", typeof(int), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(25));
        /// <summary>
        /// Thickness(0.25) sets a quarter unit on each of the four sides.
        /// </summary>
        public static readonly DependencyProperty ColumnHeaderPaddingProperty = DependencyProperty.Register("ColumnHeaderPadding", typeof(Thickness), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(new Thickness(0.25)));
        public static readonly DependencyProperty ColumnHeaderBorderThicknessProperty = DependencyProperty.Register("ColumnHeaderBorderThickness", typeof(Thickness), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(new Thickness(0.25)));
        public static readonly DependencyProperty ColumnHeaderBorderBrushProperty = DependencyProperty.Register("ColumnHeaderBorderBrush", typeof(SolidColorBrush), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(Brushes.Transparent));
        public static readonly DependencyProperty ColumnHeaderBackgroundProperty = DependencyProperty.Register("ColumnHeaderBackground", typeof(SolidColorBrush), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(Brushes.Transparent));

        public static readonly DependencyProperty CellHeightProperty = DependencyProperty.Register("CellHeight", typeof(int), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(25));
        public static readonly DependencyProperty CellPaddingProperty = DependencyProperty.Register("CellPadding", typeof(Thickness), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(new Thickness(0.25)));
        public static readonly DependencyProperty CellBorderThicknessProperty = DependencyProperty.Register("CellBorderThickness", typeof(Thickness), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(new Thickness(0.25)));
        public static readonly DependencyProperty CellBorderBrushProperty = DependencyProperty.Register("CellBorderBrush", typeof(SolidColorBrush), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(Brushes.Transparent));
        public static readonly DependencyProperty CellBackgroundProperty = DependencyProperty.Register("CellBackground", typeof(SolidColorBrush), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(Brushes.Transparent));

        public static readonly DependencyProperty IsBusyProperty = DependencyProperty.Register("IsBusy", typeof(Boolean), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(false));

        /// <summary>
        /// This default collection instance lives in shared metadata; each grid gets its own
        /// collection at construction, so rows added through one grid stay in that grid.
        /// </summary>
        public static readonly DependencyProperty DataSourceColumnsProperty = DependencyProperty.Register("DataSourceColumns", typeof(BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(new BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>(), new PropertyChangedCallback(onDataSourceColumnsPropertyChanged)));

        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set
            {
                SetValue(Windows11StyleProperty, value);
            }
        }

        public int ColumnHeaderHeight
        {
            get { return (int)GetValue(ColumnHeaderHeightProperty); }
            set
            {
                SetValue(ColumnHeaderHeightProperty, value);
            }
        }
        public Thickness ColumnHeaderPadding
        {
            get { return (Thickness)GetValue(ColumnHeaderPaddingProperty); }
            set
            {
                SetValue(ColumnHeaderPaddingProperty, value);
            }
        }
        public Thickness ColumnHeaderBorderThickness
        {
            get { return (Thickness)GetValue(ColumnHeaderBorderThicknessProperty); }
            set
            {
                SetValue(ColumnHeaderBorderThicknessProperty, value);
            }
        }
        public SolidColorBrush ColumnHeaderBorderBrush
        {
            get { return (SolidColorBrush)GetValue(ColumnHeaderBorderBrushProperty); }
            set
            {
                SetValue(ColumnHeaderBorderBrushProperty, value);
            }
        }
        public SolidColorBrush ColumnHeaderBackground
        {
            get { return (SolidColorBrush)GetValue(ColumnHeaderBackgroundProperty); }
            set
            {
                SetValue(ColumnHeaderBackgroundProperty, value);
            }
        }

        public int CellHeight
        {
            get { return (int)GetValue(CellHeightProperty); }
            set
            {
                SetValue(CellHeightProperty, value);
            }
        }
        public Thickness CellPadding
        {
            get { return (Thickness)GetValue(CellPaddingProperty); }
            set
            {
                SetValue(CellPaddingProperty, value);
            }
        }
        public Thickness CellBorderThickness
        {
            get { return (Thickness)GetValue(CellBorderThicknessProperty); }
            set
            {
                SetValue(CellBorderThicknessProperty, value);
            }
        }
        public SolidColorBrush CellBorderBrush
        {
            get { return (SolidColorBrush)GetValue(CellBorderBrushProperty); }
            set
            {
                SetValue(CellBorderBrushProperty, value);
            }
        }
        public SolidColorBrush CellBackground
        {
            get { return (SolidColorBrush)GetValue(CellBackgroundProperty); }
            set
            {
                SetValue(CellBackgroundProperty, value);
            }
        }
        public bool IsBusy
        {
            get { return (bool)GetValue(IsBusyProperty); }
            set
            {
                SetValue(IsBusyProperty, value);
            }
        }

        /// <summary>
        /// The Light style is assigned directly because Theme defaults to Default. Default matches
        /// the light branch, but as the default value it never fires the callback. If the resource
        /// is missing, Style is set to null.
        /// </summary>
        public BRASATECPrimitiveDataGrid()
        {
            SetCurrentValue(DataSourceColumnsProperty, new BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>());
            var found = (Application.Current.TryFindResource(this.GetType().Name + ".Light") as Style);

            this.Style = found;
        }
        /// <summary>
        /// The default value is Default, not Office, and nothing here derives a theme from the
        /// Office version.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECPrimitiveDataGrid), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));
        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set
            {
                SetValue(ThemeProperty, value);
            }
        }

        public BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn> DataSourceColumns
        {
            get { return (BRASATECPrimitiveDataGridObservableCollection<IDataSourceColumn>)GetValue(DataSourceColumnsProperty); }
            set
            {
                SetValue(DataSourceColumnsProperty, value);
            }
        }
        private static void onDataSourceColumnsPropertyChanged(System.Windows.DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }

        private static void OnThemePropertyChanged(System.Windows.DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Lookups use the runtime type name, so a subclass needs its own "Name.Light",
            // "Name.Dark" and "Name.Black" resources.
            var light = (Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style);
            var dark = (Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style);
            var black = (Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style);

            var OBJ = sender as BRASATECPrimitiveDataGrid;

            // Each branch returns after its check, so at most one style is assigned, and a missing
            // resource keeps the current Style.
            if (OBJ.Theme == Theme_e.Default || OBJ.Theme == Theme_e.Light)
            {
                if (light != null)
                {
                    OBJ.Style = light;
                }

                return;
            }

            if (OBJ.Theme == Theme_e.SemiDark)
            {
                if (dark != null)
                {
                    OBJ.Style = dark;
                }

                return;
            }

            if (OBJ.Theme == Theme_e.Blackout)
            {
                if (black != null)
                {
                    OBJ.Style = black;
                }
                return;
            }

            // VeryDark and Custom fall back to the light style, and Office and other values reach
            // the end with Style unchanged.
            if (OBJ.Theme == Theme_e.VeryDark || OBJ.Theme == Theme_e.Custom)
            {
                if (light != null)
                {
                    OBJ.Style = light;
                }

                return;
            }
        }
    }
}
