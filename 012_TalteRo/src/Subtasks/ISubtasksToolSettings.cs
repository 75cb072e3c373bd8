/*
 * Makes the subtasks tool's settings a kind of task pane settings, adding no members of its own.
 */
using TalteRo.Settings;

namespace TalteRo.Subtasks
{
    public interface ISubtasksToolSettings : ITaskPaneSettings
    {
    }
}
