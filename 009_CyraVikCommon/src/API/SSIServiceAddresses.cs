using CyraVik.Common.Registry;

namespace CyraVik.Common.API
{
    /// <summary>
    /// Where the licensing and update services are reached: registry values under
    /// HKCU\Software\CyraVik\Services, by default a service on this machine.
    /// </summary>
    public static class SSIServiceAddresses
    {
        public const string LocalServiceURL = "http://127.0.0.1:8731/";

        public static string RegistryPath => SSIRegistryHelper.Paths.CyraVikBasePath + @"\Services";

        public static string LicensingServiceURL => RegistryHelper.GetRegistryKeyValue<string>(RegistryPath, "LicensingServiceURL", LocalServiceURL);

        public static string UpdateServiceURL => RegistryHelper.GetRegistryKeyValue<string>(RegistryPath, "UpdateServiceURL", LocalServiceURL + "updates/");
    }
}
