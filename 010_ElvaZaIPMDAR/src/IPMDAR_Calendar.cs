/*
 * Data holder for one calendar: its ID, name and comments.
 */
namespace ElvaZa.IPMDAR
{
    public class IPMDAR_Calendar
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public string Comments { get; set; }
    }
}
