/*
 * Fixed settings for the subtasks tool: the startup dock position is Bottom and nothing is read
 * from or saved to storage. HookupEvents, UnhookEvents and Dispose do nothing, so EventsHookedUp
 * stays false.
 */
using CyraVik.Common.Events;
using TalteRo.Settings;

namespace TalteRo.Subtasks
{
    public class SubtasksToolSettings : ISubtasksToolSettings
    {
        public SubtasksToolSettings()
        {
            StartupDockPosition = TaskPaneDockPosition.Bottom;
        }
        #region ISSITaskpaneSettings
        public TaskPaneDockPosition StartupDockPosition { get; set; }

        #endregion
        #region IHasEvents

        public bool EventsHookedUp { get; private set; }

        public void Dispose()
        {
            return;
        }
        public void HookupEvents()
        {
        }

        public void UnhookEvents()
        {
        }
        #endregion
    }
}
