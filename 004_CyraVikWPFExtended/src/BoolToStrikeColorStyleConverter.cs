/*
 * One-way converter for a bool flag: true gives a light gray brush, false gives null.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using System.Windows.Media;
using CyraVik.WPF.Extensions;


namespace CyraVik.WPF.Extended
{
    internal class BoolToStrikeColorStyleConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if( (bool)value)
            {
                return Brushes.LightGray;
            }

            return null;
        }

        /// <summary>
        /// Throws, so the converter works only on one-way bindings.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
