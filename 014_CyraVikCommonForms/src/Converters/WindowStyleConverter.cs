using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace CyraVik.Common.Forms.Converters
{
    /// <summary>
    /// True (hide the title bar) gives a window without border and title bar, false the standard one.
    /// </summary>
    public class WindowStyleConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value is bool hideTitle && hideTitle ? WindowStyle.None : WindowStyle.SingleBorderWindow;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value is WindowStyle style && style == WindowStyle.None;
        }
    }
}
