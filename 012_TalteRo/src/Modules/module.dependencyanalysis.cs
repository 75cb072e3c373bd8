/*
 * Prism module that registers the dependency analysis types with the container. OnInitialized does
 * nothing, so all setup happens in RegisterTypes.
 */
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.DependencyAnalysis.DirectionalPath;
using TalteRo.DependencyAnalysis;
using Prism.Ioc;
using Prism.Mvvm;
using Prism.Modularity;

namespace TalteRo.Modules
{
    public class DependencyAnalysisModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.Register<IShowAllSettings, ShowAllSettings>();

            // Singleton settings are shared, so values set once are seen by every later resolve.
            // The directional calculator, shower and controller are built new on each resolve,
            // while the connecting-path calculator and shower are each one shared instance.
            containerRegistry.RegisterSingleton<DirectionalPathSettings>();
            containerRegistry.Register<DirectionalPathCalculator>();
            containerRegistry.Register<DirectionalPathShower>();
            containerRegistry.Register<DirectionalPathController>();
            containerRegistry.RegisterSingleton<ConnectingPathSettings>();
            containerRegistry.RegisterSingleton<ConnectingPathCalculator>();
            containerRegistry.RegisterSingleton<ConnectingPathShower>();
            containerRegistry.Register<ConnectingPathController>();

            // The tracer and trace-tools settings are shared singletons, while the trace path and
            // trace controller are built new per resolve.
            containerRegistry.RegisterSingleton<IDependencyTracerSettings, DependencyTracerSettings>();
            containerRegistry.RegisterSingleton<ITraceToolsSettings, TraceToolsSettings>();
            containerRegistry.Register<IFocusPointTaskPath, TracePath>();
            containerRegistry.Register<ITraceToolsController, TraceToolsController>();
        }
    }
}
