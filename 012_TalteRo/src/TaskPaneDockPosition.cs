/*
 * Where a task pane docks, or Floating; Bottom is 0.
 */
namespace TalteRo
{
    public enum TaskPaneDockPosition
    {
        Bottom,
        Top,
        Left,
        Right,
        Floating,
    }
}
