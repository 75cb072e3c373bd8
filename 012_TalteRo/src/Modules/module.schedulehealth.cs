/*
 * Prism module registering schedule health tools. The built-in auditor and the fourteen-point
 * settings are shared singletons. The fourteen-point auditor and runner are built new on every
 * resolve.
 */
using Prism.Ioc;
using Prism.Modularity;
using TalteRo.ScheduleHealth.DCMA;
using TalteRo.ScheduleHealth.Integrity;

namespace TalteRo.Modules
{
    public class ScheduleHealthModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterSingleton<ISSIBuiltInAuditor, BRASATECBuiltInAuditor>();

            containerRegistry.RegisterSingleton<IFourteenPointSettings, FourteenPointSettings>();
            containerRegistry.Register<IFourteenPointAuditor, FourteenPointAuditor>();
            containerRegistry.Register<IFourteenPointRunner, FourteenPointRunner>();
        }
    }
}
