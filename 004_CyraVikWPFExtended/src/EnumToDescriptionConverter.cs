using System;
using System.Globalization;
using System.Linq;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Shows an enum value as its Description text and turns that text back into the value.
    /// </summary>
    public class EnumToDescriptionConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value is Enum ? value.ToString2() : value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is Enum || !targetType.IsEnum)
                return value;
            return Enum.GetValues(targetType).Cast<object>().FirstOrDefault(x => x.ToString2() == value?.ToString());
        }
    }
}
