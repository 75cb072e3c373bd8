/*
 * Prism module that registers the schedule risk tool as a concrete type, built new on each
 * resolve; initialization does nothing.
 */
using Prism.Ioc;
using Prism.Modularity;
using TalteRo.RiskAssessments;

namespace TalteRo.Modules
{
    public class RiskAssessmentsModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {            
            containerRegistry.Register<BRASATECScheduleRiskTool>();
        }
    }
}
