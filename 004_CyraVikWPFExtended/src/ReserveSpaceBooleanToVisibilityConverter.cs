/*
 * Maps true to Visible and anything else, null or non-bool included, to Hidden, so a hidden
 * element keeps its layout space instead of collapsing. Converting back gives true only for
 * Visible.
 */
using System;
using System.Windows;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    public class ReserveSpaceBooleanToVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo info)
        {
            return value is bool && (bool)value ? Visibility.Visible : Visibility.Hidden;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo info)
        {
            return (value is Visibility && ((Visibility)value) == Visibility.Visible);
        }

        #endregion IValueConverter Members
    }

}
