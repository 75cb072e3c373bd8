// Stands in for Xceed.Wpf.Toolkit: up/down, date-time and masked text boxes as plain WPF text boxes that keep Value and Text in step.
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Xceed.Wpf.Toolkit
{
    public enum DateTimeFormat { Custom, FullDateTime, LongDate, LongTime, MonthDay, RFC1123, ShortDate, ShortTime, SortableDateTime, UniversalSortableDateTime, YearMonth }

    /// <summary>
    /// MaskedTextBox is an empty TextBox in this stub, so it has no Mask and takes any text, unlike
    /// the Xceed control, which restricts input to its Mask.
    /// </summary>
    public class MaskedTextBox : TextBox { }

    /// <summary>Text box holding a typed Value: Text shows Value, typed text is parsed back on Enter or focus loss, Up/Down keys step it.</summary>
    public abstract class UpDownBase : TextBox
    {
        /// <summary>
        /// These stubs are bare text boxes with no spinner buttons and step only with the Up and
        /// Down keys, unlike the Xceed up-down controls, which draw spinner buttons.
        /// </summary>
        protected static void OnValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) => ((UpDownBase)d).Text = ((UpDownBase)d).Show(e.NewValue);
        protected abstract string Show(object value);
        protected abstract void Parse(string text);
        protected abstract void Step(int direction);

        protected override void OnLostFocus(RoutedEventArgs e) { base.OnLostFocus(e); Parse(Text); }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            if (e.Key == Key.Enter) Parse(Text);
            else if (e.Key == Key.Up || e.Key == Key.Down) { Parse(Text); Step(e.Key == Key.Up ? 1 : -1); e.Handled = true; }
            base.OnPreviewKeyDown(e);
        }
    }

    public class DoubleUpDown : UpDownBase
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(double?), typeof(DoubleUpDown), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnValueChanged, CoerceValue));
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register("Minimum", typeof(double?), typeof(DoubleUpDown), new PropertyMetadata(double.MinValue));
        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register("Maximum", typeof(double?), typeof(DoubleUpDown), new PropertyMetadata(double.MaxValue));
        public static readonly DependencyProperty IncrementProperty = DependencyProperty.Register("Increment", typeof(double?), typeof(DoubleUpDown), new PropertyMetadata(1d));
        public static readonly DependencyProperty FormatStringProperty = DependencyProperty.Register("FormatString", typeof(string), typeof(DoubleUpDown), new PropertyMetadata(string.Empty));

        public double? Value { get => (double?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public double? Minimum { get => (double?)GetValue(MinimumProperty); set => SetValue(MinimumProperty, value); }
        public double? Maximum { get => (double?)GetValue(MaximumProperty); set => SetValue(MaximumProperty, value); }
        public double? Increment { get => (double?)GetValue(IncrementProperty); set => SetValue(IncrementProperty, value); }
        public string FormatString { get => (string)GetValue(FormatStringProperty); set => SetValue(FormatStringProperty, value); }

        static object CoerceValue(DependencyObject d, object v)
        {
            var c = (DoubleUpDown)d;
            if (!(v is double x)) return v;
            if (c.Minimum.HasValue && x < c.Minimum.Value) return c.Minimum.Value;
            if (c.Maximum.HasValue && x > c.Maximum.Value) return c.Maximum.Value;
            return x;
        }

        protected override string Show(object value) => value is double x ? x.ToString(FormatString, CultureInfo.CurrentCulture) : string.Empty;
        protected override void Parse(string text) => Value = double.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out var x) ? x : (double?)null;
        protected override void Step(int direction) => Value = (Value ?? 0d) + direction * (Increment ?? 1d);
    }

    public class DateTimeUpDown : UpDownBase
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(DateTime?), typeof(DateTimeUpDown), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnValueChanged));
        public static readonly DependencyProperty FormatProperty = DependencyProperty.Register("Format", typeof(DateTimeFormat), typeof(DateTimeUpDown), new PropertyMetadata(DateTimeFormat.FullDateTime, Reshow));
        public static readonly DependencyProperty FormatStringProperty = DependencyProperty.Register("FormatString", typeof(string), typeof(DateTimeUpDown), new PropertyMetadata(null, Reshow));
        public static readonly DependencyProperty CultureInfoProperty = DependencyProperty.Register("CultureInfo", typeof(CultureInfo), typeof(DateTimeUpDown), new PropertyMetadata(CultureInfo.CurrentCulture));

        public DateTime? Value { get => (DateTime?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public DateTimeFormat Format { get => (DateTimeFormat)GetValue(FormatProperty); set => SetValue(FormatProperty, value); }
        public string FormatString { get => (string)GetValue(FormatStringProperty); set => SetValue(FormatStringProperty, value); }
        public CultureInfo CultureInfo { get => (CultureInfo)GetValue(CultureInfoProperty); set => SetValue(CultureInfoProperty, value); }

        static void Reshow(DependencyObject d, DependencyPropertyChangedEventArgs e) => ((DateTimeUpDown)d).Text = ((DateTimeUpDown)d).Show(((DateTimeUpDown)d).Value);

        protected string Pattern(DateTimeFormat f)
        {
            var p = CultureInfo.DateTimeFormat;
            switch (f)
            {
                case DateTimeFormat.Custom: return FormatString;
                case DateTimeFormat.LongDate: return p.LongDatePattern;
                case DateTimeFormat.LongTime: return p.LongTimePattern;
                case DateTimeFormat.MonthDay: return p.MonthDayPattern;
                case DateTimeFormat.RFC1123: return p.RFC1123Pattern;
                case DateTimeFormat.ShortDate: return p.ShortDatePattern;
                case DateTimeFormat.ShortTime: return p.ShortTimePattern;
                case DateTimeFormat.SortableDateTime: return p.SortableDateTimePattern;
                case DateTimeFormat.UniversalSortableDateTime: return p.UniversalSortableDateTimePattern;
                case DateTimeFormat.YearMonth: return p.YearMonthPattern;
                default: return p.FullDateTimePattern;
            }
        }

        protected override string Show(object value) => value is DateTime x ? x.ToString(Pattern(Format), CultureInfo) : string.Empty;
        protected override void Parse(string text) => Value = DateTime.TryParse(text, CultureInfo, DateTimeStyles.None, out var x) ? x : (DateTime?)null;
        /// <summary>
        /// This stub always steps by whole days, unlike the Xceed control, which steps the date or
        /// time part under the caret.
        /// </summary>
        protected override void Step(int direction) => Value = (Value ?? DateTime.Today).AddDays(direction);
    }

    /// <summary>
    /// Nothing in this stub reads TimeFormat, and there is no drop-down calendar or time picker,
    /// unlike the Xceed DateTimePicker.
    /// </summary>
    public class DateTimePicker : DateTimeUpDown
    {
        public static readonly DependencyProperty TimeFormatProperty = DependencyProperty.Register("TimeFormat", typeof(DateTimeFormat), typeof(DateTimePicker), new PropertyMetadata(DateTimeFormat.ShortTime));
        public DateTimeFormat TimeFormat { get => (DateTimeFormat)GetValue(TimeFormatProperty); set => SetValue(TimeFormatProperty, value); }
    }
}
