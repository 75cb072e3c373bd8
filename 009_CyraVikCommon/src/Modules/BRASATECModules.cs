/*
 * Three Prism modules each register one group of services with the container: helpers, licensing
 * and updating. Their OnInitialized methods do nothing, so all their work is in RegisterTypes. A
 * singleton registration gives every resolver the same instance, and a plain Register gives a new
 * instance on each resolve.
 */
using CyraVik.Common.API;
using CyraVik.Common.FileServices;
using CyraVik.Common.Files;
using CyraVik.Common.Licensing;
using CyraVik.Common.Logging;
using CyraVik.Common.Updates;
using CyraVik.WaitIndicator;
using Prism.Ioc;
using Prism.Modularity;

namespace CyraVik.Common.Modules
{
    /// <summary>
    /// Registers the logger, the web API service and the file helpers the add-in services use.
    /// </summary>
    public class BRASATECHelperModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider) { }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // The logger is a singleton so every service writes through the one writer that Start
            // opened.
            containerRegistry.RegisterSingleton<ISSILogger, SSILogger>();
            containerRegistry.Register<ISSIWebAPIService, SSIWebAPIService>();
            containerRegistry.Register<IProgressCallback, ProgressBarCallback>();
            containerRegistry.Register<ISSIFileDownloader, SSIFileDownloader>();
            containerRegistry.Register<IFileUnblocker, FileUnblocker>();
            containerRegistry.Register<IZipFileExtractor, ZipFileExtractor>();
            // The progress keeper is a singleton, so each part of the add-in that resolves it gets
            // the same instance.
            containerRegistry.RegisterSingleton<ProgressIndication.IProgressKeeper, ProgressIndication.ProgressKeeper>();
        }
    }

    public class BRASATECLicensingModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider) { }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // The licenser is a singleton, so the SSIApp set on it stays in place for later
            // ActivateUser calls. Its constructor takes ISSIWebAPIService, which the helper module
            // registers, so that module must be registered before a licenser is resolved.
            containerRegistry.RegisterSingleton<ISSILicenser, SSILicenser>();
            containerRegistry.Register<ISSIActivationDetails, SSIActivationDetails>();
        }
    }

    public class BRASATECUpdatingModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider) { }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.Register<ISSIUpdatesFileReader, BRASATECUpdatesJSONFileReader>();
            containerRegistry.Register<ISSIUpdateChecker, BRASATECUpdateChecker>();
            containerRegistry.RegisterSingleton<IAldeTixUpdater, AldeTixUpdater>();
        }
    }
}
