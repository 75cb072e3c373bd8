/*
 * Makes the toolbox settings a kind of task pane settings, adding no members of its own.
 */
using TalteRo.Settings;

namespace TalteRo.Toolbox
{
    public interface IToolboxSettings : ITaskPaneSettings
    {
    }
}
