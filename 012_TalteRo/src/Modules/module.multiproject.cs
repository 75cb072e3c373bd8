/*
 * Prism module registering the multi-project tools. Handoff settings, change recording and
 * importing, synchronizing, integrating and distributing are shared singletons. The general
 * handoff tool, the master-project linker and the external dependency converter are created new on
 * each resolve.
 */
using Prism.Ioc;
using Prism.Mvvm;
using Prism.Modularity;
using TalteRo.MultiProject.Tools;
using TalteRo.MultiProject;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Recording;

namespace TalteRo.Modules
{
    public class MultiProjectModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {

        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterSingleton<IMultiProjectHandoffSettings, MultiProjectHandoffSettings>();

            containerRegistry.Register<IMultiProjectHandoffGeneral, MultiProjectHandoffGeneral>();
            containerRegistry.Register<IMasterProjectLinker, MasterProjectLinker>();
            containerRegistry.Register<ExternalDependencyConverter>();

            containerRegistry.RegisterSingleton<ISubprojectSynchronizer, SubprojectSynchronizer>();


            // Registered as a singleton, so every consumer resolving the recorder interface gets
            // this one instance.
            containerRegistry.RegisterSingleton<ISSIChangeRecorder, BRASATECChangeRecorder2>();
            containerRegistry.RegisterSingleton<ISSIChangeImporter, SSIChangeImporter>();

            containerRegistry.RegisterSingleton<ISubprojectIntegrator, SubprojectIntegrator>();
            containerRegistry.RegisterSingleton<ISubprojectDistributor, SubprojectDistributor>();
        }
    }
}
