/*
 * Shows a duration stored in minutes as whole days of 480 minutes with a d suffix, and turns day
 * text back into minutes at the same rate.
 */
using System;
using System.Windows.Data;

namespace MibeTra.Converters
{
    public class MSPDurationMinutesToDayStringConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            int duration;
            if (Int32.TryParse(value.ToString(), out duration))
            {
                // Integer division drops the remainder, so 1000 minutes shows as "2d".
                return (duration / 480).ToString() + "d";
            }
            return "0d";
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            int duration;
            if (Int32.TryParse(value.ToString().Trim().TrimEnd('d'), out duration))
            {
                // The "d" that Convert writes is removed first, so "2d" and "2" both
                // return 960.
                return duration * 480;
            }
            // Text that does not parse as a whole number, such as "1.5d", gives 0.
            return 0;
        }
    }
}
