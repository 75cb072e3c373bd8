/*
 * Supplies a data grid column for DateTime values: it shows formatted read-only text in view mode
 * and an Xceed DateTimePicker in edit mode. Both generators first try the resolved row property
 * (BindableProperty). When none resolves but the row item is itself a system type, they build the
 * control from the item value through BindSystemTypeToCell. DateTimePickerFormat sets the picker
 * format and also picks the culture pattern used as the display StringFormat, so both modes show
 * the same layout. Control, the bindings and the grid's Theme and ControlHeight are shared with
 * the base column. Any exception thrown while building is shown in a message box, and the cell
 * gets null.
 */
using CyraVik.WPF.Core;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Threading;
using Xceed.Wpf.Toolkit;

namespace CyraVik.WPF.Extended
{
    public class BRASATECDataGridDateTimeColumn : BRASATECDataGridCustomColumn
    {
        /// <summary>
        /// Defaults to FullDateTime, so an unset column shows the current culture's full date and
        /// time pattern in both the text and the picker.
        /// </summary>
        public static readonly DependencyProperty DateTimePickerFormatProperty = DependencyProperty.Register(nameof(DateTimePickerFormat), typeof(DateTimeFormat), typeof(BRASATECDataGridDateTimeColumn), new PropertyMetadata(DateTimeFormat.FullDateTime));
        /// <summary>
        /// Defaults to ShortTime and only reaches the picker's TimeFormat in edit mode; the display
        /// text never reads it.
        /// </summary>
        public static readonly DependencyProperty DateTimePickerTimeFormatProperty = DependencyProperty.Register(nameof(DateTimePickerTimeFormat), typeof(DateTimeFormat), typeof(BRASATECDataGridDateTimeColumn), new PropertyMetadata(DateTimeFormat.ShortTime));

        public DateTimeFormat DateTimePickerFormat
        {
            get { return (DateTimeFormat)GetValue(DateTimePickerFormatProperty); }
            set { SetValue(DateTimePickerFormatProperty, value); }
        }

        public DateTimeFormat DateTimePickerTimeFormat
        {
            get { return (DateTimeFormat)GetValue(DateTimePickerTimeFormatProperty); }
            set { SetValue(DateTimePickerTimeFormatProperty, value); }
        }

        /// <summary>
        /// When no row property resolves, the generators cast Binding to Binding to read its Path,
        /// so that path expects a plain Binding rather than another BindingBase.
        /// </summary>
        public BRASATECDataGridDateTimeColumn(BindingBase binding) : base(binding)
        {
        }

        public BRASATECDataGridDateTimeColumn() : base()
        {
        }

        /// <summary>
        /// Builds the editing control: a DateTimePicker, either bound to the row property or filled
        /// from the item value, then styled by the grid theme, sized to ControlHeight and focused
        /// after a dispatch.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            try
            {
                var dataGrid = DataGridOwner as SSIDataGrid;

                CatchExceptions(dataGrid);

                // Called before BindableProperty and ViewModelPropertyBinding are read below, so
                // this order must be kept.
                InitializeCellProperties(dataItem);

                // PropertyChanged pushes each picker change to the source immediately instead of
                // waiting for the binding's default trigger.
                ViewModelPropertyBinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;

                if (BindableProperty != null)
                {
                    // Only an exact DateTime property gets a picker; any other type, including
                    // DateTime? (a different type), reaches the exception below and yields a null
                    // editing element.
                    if (BindableProperty.PropertyType == typeof(DateTime))
                    {
                        // CurrentCulture is read when the editor is created, so a later culture
                        // change affects only editors generated afterwards.
                        Control = new DateTimePicker();
                        (Control as DateTimePicker).Format = DateTimePickerFormat;
                        (Control as DateTimePicker).TimeFormat = DateTimePickerTimeFormat;
                        (Control as DateTimePicker).CultureInfo = CultureInfo.CurrentCulture;
                        Control.SetBinding(DateTimePicker.ValueProperty, ViewModelPropertyBinding);
                        // The column must belong to a BRASATECDataGrid, because its Theme and
                        // ControlHeight are read here and below. With none, the toolkit's default
                        // style is kept. A missing resource key makes TryFindResource return null,
                        // which also falls back to the default style.
                        switch (dataGrid.Theme)
                        {
                            case Theme_e.none:
                                break;
                            case Theme_e.light:
                            case Theme_e.lightBlue:
                            case Theme_e.lightGreen:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Light") as Style;
                                break;
                            case Theme_e.dark:
                            case Theme_e.darkBlue:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Dark") as Style;
                                break;
                            case Theme_e.black:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Black") as Style;
                                break;
                        }
                    }
                    else
                        throw new Exception(string.Format($"The column does not contain definition for the type {BindableProperty.PropertyType}"));
                }
                else
                {
                    // With no resolved property, a row item for which TypeHelper.IsSystemType is
                    // false means the binding path named a missing property, so the method throws
                    // with that path; a system-typed item is bound directly instead.
                    if (!TypeHelper.IsSystemType(dataItem.GetType()))
                    {
                        string name = string.Empty;
                        // A binding without a Path gives a message with no name; otherwise the
                        // path text is placed in the message. Either way the exception is caught
                        // and reported below.
                        if (((Binding)Binding).Path == null)
                            throw new Exception("Provided binding property does not exist.");
                        else
                            name = ((Binding)Binding).Path.Path;

                        throw new Exception("Provided binding property " + name + " does not exist.");
                    }
                    // The callback creates a fresh picker and assigns Control. (DateTime)dataItem
                    // unboxes the item, so a system-typed item that is not a DateTime throws
                    // InvalidCastException, which the catch block reports.
                    BindSystemTypeToCell<DateTimePicker>(dataItem, x =>
                    {
                        Control = new DateTimePicker();
                        (Control as DateTimePicker).Format = DateTimePickerFormat;
                        (Control as DateTimePicker).TimeFormat = DateTimePickerTimeFormat;
                        (Control as DateTimePicker).CultureInfo = CultureInfo.CurrentCulture;
                        (Control as DateTimePicker).Value = (DateTime)dataItem;
                        switch (dataGrid.Theme)
                        {
                            case Theme_e.none:
                                break;
                            case Theme_e.light:
                            case Theme_e.lightBlue:
                            case Theme_e.lightGreen:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Light") as Style;
                                break;
                            case Theme_e.dark:
                            case Theme_e.darkBlue:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Dark") as Style;
                                break;
                            case Theme_e.black:
                                (Control as DateTimePicker).Style = Application.Current.TryFindResource("DateTimePicker.Black") as Style;
                                break;
                        }
                    });
                }

                // Runs after either branch, so the bound picker and the directly filled picker
                // both take the grid's ControlHeight and are centred vertically.
                Control.Height = dataGrid.ControlHeight;
                Control.VerticalAlignment = VerticalAlignment.Center;
                (Control as DateTimePicker).VerticalContentAlignment = VerticalAlignment.Center;

                // Focus is queued at Input priority rather than called now, because the control is
                // only placed in the cell after this method returns.
                this.Dispatcher.BeginInvoke(DispatcherPriority.Input, new Action(() =>
                {
                    Control.Focus();
                }));

                return Control;
            }
            catch (Exception ex)
            {
                // Errors are shown with message and stack trace instead of being rethrown. The
                // null return leaves the cell without an editing element.
                System.Windows.MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }

        /// <summary>
        /// Builds the display element: a BRASATECTextBlock whose binding StringFormat follows
        /// DateTimePickerFormat, so the view text matches the editor's layout.
        /// </summary>
        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            try
            {
                var dataGrid = DataGridOwner as SSIDataGrid;

                InitializeColumn(dataGrid, dataItem);

                if (BindableProperty != null)
                {
                    if (BindableProperty.PropertyType == typeof(DateTime))
                    {
                        // Creating a specific culture from the current culture's name maps a
                        // neutral culture such as "en" to a specific one such as en-US before its
                        // patterns are read.
                        DateTimeFormatInfo dtf = CultureInfo.CreateSpecificCulture(CultureInfo.CurrentCulture.Name).DateTimeFormat;
                        switch (DateTimePickerFormat)
                        {
                            // Custom assigns no StringFormat, so the text keeps whatever format
                            // the binding already carries.
                            case DateTimeFormat.Custom:
                                {
                                    break;
                                }
                            case DateTimeFormat.FullDateTime:
                                {
                                    // In en-US, for example, this pattern is "dddd, MMMM d, yyyy
                                    // h:mm:ss tt", giving a weekday and month name followed by a
                                    // 12-hour time.
                                    ViewModelPropertyBinding.StringFormat = dtf.FullDateTimePattern;
                                    break;
                                }
                            case DateTimeFormat.LongDate:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.LongDatePattern;
                                    break;
                                }
                            case DateTimeFormat.MonthDay:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.MonthDayPattern;
                                    break;
                                }
                            case DateTimeFormat.RFC1123:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.RFC1123Pattern;
                                    break;
                                }
                            case DateTimeFormat.ShortDate:
                                {
                                    // In en-US this is "M/d/yyyy": month and day without leading
                                    // zeros and a four-digit year.
                                    ViewModelPropertyBinding.StringFormat = dtf.ShortDatePattern;
                                    break;
                                }
                            case DateTimeFormat.SortableDateTime:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.SortableDateTimePattern;
                                    break;
                                }
                            case DateTimeFormat.UniversalSortableDateTime:
                                {
                                    // This pattern ends in a literal Z but does not convert the
                                    // value; it is formatted as stored, whatever its Kind.
                                    ViewModelPropertyBinding.StringFormat = dtf.UniversalSortableDateTimePattern;
                                    break;
                                }
                            case DateTimeFormat.YearMonth:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.YearMonthPattern;
                                    break;
                                }
                            case DateTimeFormat.ShortTime:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.ShortTimePattern;
                                    break;
                                }
                            case DateTimeFormat.LongTime:
                                {
                                    ViewModelPropertyBinding.StringFormat = dtf.LongTimePattern;
                                    break;
                                }
                        }
                        // The text block is created only after StringFormat is set, so the chosen
                        // pattern applies from the first render. ThemePropertyBinding supplies the
                        // theme.
                        Control = CreateTextBlock(ViewModelPropertyBinding, ThemePropertyBinding);
                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;
                    }
                    else
                        throw new Exception(string.Format($"The column does not contain definition for the type {BindableProperty.PropertyType}"));
                }
                else
                {
                    if (!TypeHelper.IsSystemType(dataItem.GetType()))
                    {
                        string name = string.Empty;
                        if (((Binding)Binding).Path == null)
                            throw new Exception("Provided binding property does not exist.");
                        else
                            name = ((Binding)Binding).Path.Path;

                        throw new Exception("Provided binding property " + name + " does not exist.");
                    }
                    // For a DateTime item, ToString uses the current culture's general pattern
                    // (short date plus long time), so DateTimePickerFormat does not apply on this
                    // path. The theme is copied once from the grid instead of bound.
                    BindSystemTypeToCell<BRASATECTextBlock>(dataItem, x =>
                    {
                        x.Text = dataItem.ToString();
                        x.Theme = dataGrid.Theme;
                        x.Padding = TextBlockPadding;
                    });
                }

                // Same sizing as the editor, so switching between view and edit keeps the row
                // height steady when ControlHeight is set.
                Control.Height = dataGrid.ControlHeight;
                Control.VerticalAlignment = VerticalAlignment.Center;
                return Control;
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }
    }
}
