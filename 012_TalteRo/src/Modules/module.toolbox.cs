/*
 * Prism module registering the toolbox. Toolbox settings and subtask settings are shared
 * singletons, while the redundant-logic remover and the toolbox service are built new on each
 * resolve.
 */
using Prism.Ioc;
using Prism.Modularity;
using TalteRo.Toolbox;
using TalteRo.Subtasks;

namespace TalteRo.Modules
{
    public class ToolboxModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterSingleton<IToolboxSettings, ToolboxSettings>();

            containerRegistry.Register<RedundantLogicRemover>();
            containerRegistry.Register<ISSIToolbox, SSIToolbox>();

            containerRegistry.RegisterSingleton<ISubtasksToolSettings, SubtasksToolSettings>();
        }
    }
}
