/*
 * One-way converter for a bool flag: true gives strikethrough text decorations, false gives null
 * (no decoration).
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using CyraVik.WPF.Extensions;


namespace CyraVik.WPF.Extended
{
    internal class BoolToStrikeStyleConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if( (bool)value)
            {
                return TextDecorations.Strikethrough;
            }

            return null;
        }

        /// <summary>
        /// Throws, so it is used only on one-way bindings.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
