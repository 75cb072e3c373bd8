/*
 * Gives the Common tests a fresh temp folder, a loopback licensing and update service whose
 * addresses are written to the add-in's registry keys, and a newly built add-in whose per-user
 * registry settings are deleted before it starts.
 */
using CyraVik.Common.API;
using CyraVik.Common.Modules;
using CyraVik.Common.Registry;
using Microsoft.Win32;
using Prism.Ioc;
using Prism.Unity;
using Services;
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace CyraVik.Common.Tests
{
    /// <summary>
    /// Starts the add-in the way the bootstrapper does (its modules, then IAldeTix) for MS Project,
    /// with no licence key, no trial and the services pointed at a loopback stand-in.
    /// </summary>
    internal static class AddInFixture
    {
        public static string TempFolder(string name)
        {
            // The GUID suffix keeps folders of different tests and runs apart.
            var dir = Path.Combine(Path.GetTempPath(), "cyravik-common-tests", name + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        public static LicensingAndUpdateService StartServices(string updatesFolder, out string prefix)
        {
            // Port 0 lets the system choose a free loopback port; the probe is stopped straight
            // away so the returned service can listen on that port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            prefix = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/";
            probe.Stop();
            RegistryHelper.SaveRegistryKeyValue(SSIServiceAddresses.RegistryPath, "LicensingServiceURL", prefix);
            RegistryHelper.SaveRegistryKeyValue(SSIServiceAddresses.RegistryPath, "UpdateServiceURL", prefix + "updates/");
            return new LicensingAndUpdateService(prefix, updatesFolder);
        }

        public static IAldeTix StartProjectAddIn()
        {
            // Deleting the per-user subtree makes each start begin with no stored key or trial;
            // the false argument means a missing subtree is not an error, and key? covers a
            // missing CyraVik key.
            using (var key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\CyraVik", true))
                key?.DeleteSubKeyTree("CyraVik for Microsoft Project", false);
            // A new container on every call gives each test its own singleton IAldeTix.
            var container = new UnityContainerExtension();
            new BRASATECHelperModule().RegisterTypes(container);
            new BRASATECLicensingModule().RegisterTypes(container);
            new BRASATECUpdatingModule().RegisterTypes(container);
            container.RegisterSingleton<IAldeTix, AldeTix>();
            var app = container.Resolve<IAldeTix>();
            app.Initialize(AldeTixName.SSI_Tools_For_MSProject, new DateTime(2024, 7, 3), "4.1.0.0", null);
            return app;
        }
    }
}
