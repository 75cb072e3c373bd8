using System;
using Xceed.Wpf.Toolkit;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Themed date picker: SelectedDate is the picked date, shown with the DateFormat pattern.
    /// </summary>
    public class BRASATECDateTimePicker : SSIDateTimeUpDown
    {
        public DateTime? SelectedDate
        {
            get { return Value; }
            set { Value = value; }
        }

        public string DateFormat
        {
            get { return FormatString; }
            set
            {
                Format = DateTimeFormat.Custom;
                FormatString = value;
            }
        }

        public bool TimePickerIsVisible { get; set; }
        public string CalendarTitle { get; set; }
        public string ImageName { get; set; }
    }
}
