/*
 * Prism module registering the sanitizer. Its settings are created new on each resolve, while the
 * sanitizer itself is one shared instance; initialization does nothing.
 */
using Prism.Ioc;
using Prism.Modularity;
using TalteRo.Sanitization;

namespace TalteRo.Modules
{
    public class SanitizerModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.Register<ISanitizerSettings, SanitizerSettings>();
            containerRegistry.RegisterSingleton<IScheduleSanitizer, ScheduleSanitizer>();
        }
    }
}
