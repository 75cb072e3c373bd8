/*
 * Places a task at an outline level under its parent task ID.
 */
namespace ElvaZa.IPMDAR
{
    public class IPMDAR_TaskOutlineNode
    {
        public int Level { get; set; }
        public string TaskID { get; set; }
        public string ParentTaskID { get; set; }
    }
}
