using System;
using System.Globalization;

namespace CyraVik.Common.Globalization
{
    public static class GlobalizationManager
    {
        private static readonly string[] StoredDateFormats = { "yyyy-MM-dd", "MM-dd-yyyy", "M/d/yyyy", "M-d-yyyy", "yyyy/MM/dd" };

        /// <summary>
        /// Rewrites a stored date (year-month-day, or an older US form) as "MM-dd-yyyy"; text in no
        /// known form comes back unchanged.
        /// </summary>
        public static string ConvertDateToUSFormat(string date)
        {
            return DateTime.TryParseExact(date?.Trim(), StoredDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out var parsed)
                ? parsed.ToString("MM-dd-yyyy", CultureInfo.InvariantCulture)
                : date;
        }

        /// <summary>
        /// A percent in the user's culture with as many decimals as needed (up to two): 0.125 gives
        /// "12.5%". isFraction false means the value is already in percent (50 = 50%).
        /// </summary>
        public static string ToFlexiblePercent(this double value, bool isFraction = true)
        {
            return (isFraction ? value : value / 100).ToString("#,##0.##%", CultureInfo.CurrentCulture);
        }
    }
}
