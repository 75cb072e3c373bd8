/*
 * Prism module that registers five service interfaces with their implementations as container
 * singletons. Its initialization step does nothing.
 */
using Prism.Ioc;
using Prism.Modularity;

namespace MSProjectUtilities.Modules
{
    public class MSPUtilitiesModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // RegisterSingleton makes every resolve of each interface from this container return
            // one shared instance.
            containerRegistry.RegisterSingleton<IMSPOptimizer, MSPOptimizer>();
            containerRegistry.RegisterSingleton<MultiProject.IMSPIntegratedProjectHelper, MultiProject.MSPIntegratedProjectHelper>();
            containerRegistry.RegisterSingleton<ProjectServer.IProjectServerHelper, ProjectServer.ProjectServerHelper>();
            containerRegistry.RegisterSingleton<IMSPFieldHelper, MSPFieldHelper>();
            containerRegistry.RegisterSingleton<IMSPHelper, MSPHelper>();
        }
    }
}
