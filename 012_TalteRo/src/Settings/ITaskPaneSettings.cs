/*
 * Task pane settings that give the pane's dock position at startup.
 */
using CyraVik.Common.Events;
using System;

namespace TalteRo.Settings
{
    public interface ITaskPaneSettings : IHasEvents, IDisposable
    {
        TaskPaneDockPosition StartupDockPosition { get; set; }
    }
}
