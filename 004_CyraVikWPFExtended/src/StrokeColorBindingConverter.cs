/*
 * Converts a Theme_e value into a stroke color for a binding. The Black theme gets one color, and
 * every other theme, including values with no listed case, shares another; converting back is not
 * supported.
 */
using CyraVik.WPF.Core;
using System;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    public class StrokeColorBindingConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The value is cast directly, so a null or non-Theme_e source fails at this cast
            // instead of reaching the default case.
            switch ((Theme_e)value)
            {
                default:
                case Theme_e.Classic:
                case Theme_e.Light:
                case Theme_e.Dark:
                case Theme_e.OSDefault:
                case Theme_e.OSDefaultDark:
                case Theme_e.Office:
                    return SSIDataGrid.getColorFromHex("#FF989898");
                case Theme_e.Black:
                    return SSIDataGrid.getColorFromHex("#FFFFFF");
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
