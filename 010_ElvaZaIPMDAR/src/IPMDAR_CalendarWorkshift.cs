/*
 * Weekly work-hour pattern for a calendar, keyed by CalendarID, with nullable hours for each
 * weekday and an optional ordinal.
 */
namespace ElvaZa.IPMDAR
{
    public class IPMDAR_CalendarWorkshift
    {
        public string CalendarID { get; set; }
        public int? Ordinal { get; set; }
        /// <summary>
        /// Each day's null stays distinct from zero hours.
        /// </summary>
        public double? SundayWorkHours { get; set; }
        public double? MondayWorkHours { get; set; }
        public double? TuesdayWorkHours { get; set; }
        public double? WednesdayWorkHours { get; set; }
        public double? ThursdayWorkHours { get; set; }
        public double? FridayWorkHours { get; set; }
        public double? SaturdayWorkHours { get; set; }

    }
}
