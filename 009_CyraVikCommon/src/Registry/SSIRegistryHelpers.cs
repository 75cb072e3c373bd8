using Microsoft.Win32;
using CyraVik.Common.Files;
using System;
using System.Globalization;

namespace CyraVik.Common.Registry
{
    /// <summary>
    /// Provides helper constants and methods for working with SSI registry paths,
    /// application settings, and Office Add-in registration.
    /// </summary>
    public static class SSIRegistryHelper
    {
        public static string CyraVikForMSP_HKCU32_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Microsoft\Office\MS Project\AddIns\ElvaZa";
        public static string CyraVikForMSP_HKLM32_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\MS Project\AddIns\ElvaZa";
        public static string CyraVikForMSP_HKCU64_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\MS Project\Addins\ElvaZa";
        public static string CyraVikForMSP_HKLM64_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Office\MS Project\Addins\ElvaZa";

        public static string CyraVikForMSE_HKCU32_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Microsoft\Office\Excel\AddIns\JalviLio";
        public static string CyraVikForMSE_HKLM32_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\Excel\AddIns\JalviLio";
        public static string CyraVikForMSE_HKCU64_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\Excel\Addins\JalviLio";
        public static string CyraVikForMSE_HKLM64_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Office\Excel\Addins\JalviLio";

        public static string MelreNiaPro_HKCU32_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\AddIns\MileVo";
        public static string MelreNiaPro_HKLM32_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\PowerPoint\AddIns\MileVo";
        public static string MelreNiaPro_HKCU64_ManifestPath { get; } = @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\PowerPoint\Addins\MileVo";
        public static string MelreNiaPro_HKLM64_ManifestPath { get; } = @"HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Office\PowerPoint\Addins\MileVo";

        public static SSIRegistryPaths Paths = new SSIRegistryPaths();

        /// <summary>
        /// Reads the legacy license key from the old SSI MS Project startup settings path.
        /// Optionally requires the user to have the SSI Bundle installed.
        /// </summary>
        /// <param name="requiresBundle">When true, only returns the old key if the user has the SSI Bundle installed.</param>
        public static string GetOldLicenseKey(bool requiresBundle)
        {
            // With requiresBundle set and no bundle present, the old key is ignored entirely.
            if (requiresBundle) { if (SSIFileHelper.UserHasSSIBundle()) { return RegistryHelper.GetRegistryKeyValue(Paths.OldSSIMSProjectStartupSettingsPath, OldSSIRegistryValue.ActivationKeyString.ToString(), string.Empty); } else { return string.Empty; } }
            return RegistryHelper.GetRegistryKeyValue(Paths.OldSSIMSProjectStartupSettingsPath, OldSSIRegistryValue.ActivationKeyString.ToString(), string.Empty);
        }

        /// <summary>
        /// Initializes all registry keys for a given SSI application, including its base path,
        /// license key, install directory, and user settings. Also sets up update settings.
        /// </summary>
        /// <param name="appName">The SSI application to initialize registry keys for.</param>
        public static void SetupSSIAppRegistryKeys( AldeTixName appName )
        {
            SetupBaseRegistryKey( appName );
            SetupUpdateSettingsRegistryKeys(appName);
        }

        /// <summary>
        /// Creates the base registry path and all associated values for an SSI application,
        /// including migrating license keys and first-use date from legacy paths where applicable.
        /// </summary>
        /// <param name="appName">The SSI application whose base registry path is being set up.</param>
        private static void SetupBaseRegistryKey( AldeTixName appName )
        {
            string keyPath = Paths.GetSSIAppBasePath( appName );
            // Opened only to create the path; the key is disposed at once, and later writes reopen
            // it by path.
            using (RegistryKey pathKey = RegistryHelper.CreateRegistryPath(keyPath))
            {
            }

            // We no longer use an activation string and instead use a LicenseKey string variable for the new CyraVikRef Library
            string licenseKey; 

            // If SSI Bundle exists - read the license key from the shared paths. Else, read it from the old path.
            if (SSIFileHelper.UserHasSSIBundle())
            {
                // Check first for existing 
                licenseKey = RegistryHelper.GetRegistryKeyValue(Paths.CyraVikBasePath, AldeTixRegistryValue.LicenseKey.ToString(), string.Empty);
                // The shared base path takes precedence; the Presentation Pro path is used only as
                // a fallback when that is empty.
                if( licenseKey == string.Empty )
                {
                    licenseKey = RegistryHelper.GetRegistryKeyValue(Paths.MelreNiaProBasePath, AldeTixRegistryValue.LicenseKey.ToString(), string.Empty);
                }
            }
            else
            {
                bool requiresBundle = false;
                if ( appName == AldeTixName.SSI_Presentation_Pro ||
                            appName == AldeTixName.SSI_Tools_For_MSExcel)
                {
                    // For these two apps, a key from the old Project-only path is used only when
                    // the bundle is installed.
                    requiresBundle = true;
                }
                licenseKey = GetOldLicenseKey(requiresBundle);
            }
            // Create-only, so a license already stored for this app is kept even when a different
            // one was found above.
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.LicenseKey.ToString(), licenseKey);
            // Trial license key
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.TrialLicenseKey.ToString(), string.Empty);

            // First Use Date
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.FirstUseDate.ToString(), DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) );

            // Write old registry entry (MSProject Only)
            if( appName == AldeTixName.SSI_Tools_For_MSProject)
            {
                // Keeps the legacy startup values present for Project; existing values are left as
                // they are.
                RegistryHelper.CreateRegistryKey(Paths.OldSSIMSProjectStartupSettingsPath, OldSSIRegistryValue.ssiFirstUseDate.ToString(), DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
                RegistryHelper.CreateRegistryKey(Paths.OldSSIMSProjectStartupSettingsPath, OldSSIRegistryValue.ActivationKeyString.ToString(), string.Empty);
            }

            // Set Version and Build
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.Version.ToString(), string.Empty );

            // Created empty, and an empty BuildDate fails the exact parse on read, so callers get
            // their default.
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.BuildDate.ToString(), string.Empty );
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.Install.ToString(), SSIFileHelper.GetSSIAddinBaseInstallDirectoryPath(appName));
            // Other user data used by the backend
            RegistryHelper.CreateRegistryKey(keyPath, AldeTixRegistryValue.UserEmail.ToString(), string.Empty);
        }

        /// <summary>
        /// Creates the update settings registry keys for a given SSI application,
        /// including update frequency, method, local path, and last time checked.
        /// </summary>
        /// <param name="appName">The SSI application to set up update settings for.</param>
        private static void SetupUpdateSettingsRegistryKeys( AldeTixName appName )
        {
            // Update Settings
            string updateSettingsPath = GetUpdateRegistryPath(appName);
            // The returned key is not disposed here.
            RegistryHelper.CreateRegistryPath(updateSettingsPath);
            RegistryHelper.CreateRegistryKey(updateSettingsPath, SSIUpdateSetting.UpdateFrequency.ToString(), 1);
            // Must run before any UpdateOnline migration is lost. A missing "UpdateOnline" value
            // reads as true, that is, Online.
            RegistryHelper.CreateRegistryKey(updateSettingsPath, SSIUpdateSetting.UpdateMethod.ToString(), (int)GetOldSavedUpdateMethod(appName));
            RegistryHelper.CreateRegistryKey(updateSettingsPath, SSIUpdateSetting.LocalUpdatePath.ToString(), string.Empty);
            RegistryHelper.CreateRegistryKey(updateSettingsPath, SSIUpdateSetting.LastTimeChecked.ToString(), DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
        }

        /// <summary>
        /// Returns the registry path for update settings for a given SSI application.
        /// </summary>
        /// <param name="appName">The SSI application whose update registry path is being retrieved.</param>
        private static string GetUpdateRegistryPath(AldeTixName appName)
        {
            string updatePath = string.Empty;
            if( appName == AldeTixName.SSI_Tools_For_MSProject) { updatePath = Paths.SSIMSProjectUpdateSettingsPath;  }
            else if( appName == AldeTixName.SSI_Presentation_Pro ) { updatePath = Paths.MelreNiaProUpdateSettingsPath; }
            else if( appName == AldeTixName.SSI_Tools_For_MSExcel) { updatePath = Paths.SSIMSExcelUpdateSettingsPath; }
            // Unknown apps get an empty path, which the registry helpers treat as a no-op or as
            // their default value.
            return updatePath;
        }

        /// <summary>
        /// Reads the saved "UpdateOnline" flag from the application's update settings path.
        /// </summary>
        /// <param name="appName">The SSI application whose update path is being loaded.</param>
        public static SSIUpdateMethod GetOldSavedUpdateMethod(AldeTixName appName)
        {
            string updatePath = GetUpdateRegistryPath(appName);
                
            // With an empty path the result is the default true, so the method returns Online.
            return RegistryHelper.GetRegistryKeyValue(updatePath, "UpdateOnline", true) ? SSIUpdateMethod.Online : SSIUpdateMethod.Locally;
        }

        /// <summary>
        /// Opens only the HKCU add-in key; the caller must dispose it. An unknown app returns null.
        /// </summary>
        public static RegistryKey GetSSIAddInOfficeRegistryKey( AldeTixName appName )
        {
            switch (appName)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return RegistryHelper.GetCurrentUserRegistryKey(SSIRegistryPaths.MSProjectAddInPath);
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return RegistryHelper.GetCurrentUserRegistryKey(SSIRegistryPaths.ExcelAddInPath);
                case AldeTixName.SSI_Presentation_Pro:
                    return RegistryHelper.GetCurrentUserRegistryKey(SSIRegistryPaths.PowerPointAddInPath);
                default: 
                    return null;
            }
        }
    }

    /// <summary>
    /// Defines all standard registry path constants for CyraVik applications,
    /// including base paths, update settings paths, and Office Add-in paths.
    /// </summary>
    public class SSIRegistryPaths
    {
        public string SSIMSProjectBasePath { get { return @"HKEY_CURRENT_USER\Software\CyraVik\CyraVik for Microsoft Project"; } }
        public string SSIMSProjectUpdateSettingsPath { get { return $@"HKEY_CURRENT_USER\SOFTWARE\CyraVik\CyraVik for Microsoft Project\Default Settings\Default Update Settings"; } }
        public string SSIMSExcelBasePath { get { return @"HKEY_CURRENT_USER\Software\CyraVik\CyraVik for Microsoft Excel"; } }
        public string SSIMSExcelUpdateSettingsPath { get { return $@"HKEY_CURRENT_USER\SOFTWARE\CyraVik\CyraVik for Microsoft Excel\Default Settings\Default Update Settings"; } }
        public string MelreNiaProBasePath { get { return @"HKEY_CURRENT_USER\Software\CyraVik\Presentation Professional"; } }
        public string MelreNiaProUpdateSettingsPath { get { return $@"HKEY_CURRENT_USER\SOFTWARE\CyraVik\Presentation Professional\Default Settings\Default Update Settings"; } }
        public string OldSSIMSProjectStartupSettingsPath { get { return @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\SSI_Tools\Startup"; } }

        public string SSIMSProject32ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\MS Project\AddIns\ElvaZa"; } }
        public string MelreNiaPro32ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\AddIns\MileVo"; } }
        public string SSIMSProject64ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\MS Project\Addins\ElvaZa"; } }
        public string MelreNiaPro64ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\PowerPoint\Addins\MileVo"; } }

        public string CyraVikBasePath { get { return @"HKEY_CURRENT_USER\Software\CyraVik"; } }

        public string GetSSIAppBasePath(AldeTixName SSIAppName)
        {
            switch (SSIAppName)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return this.SSIMSProjectBasePath;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return this.SSIMSExcelBasePath;
                case AldeTixName.SSI_Presentation_Pro:
                    return this.MelreNiaProBasePath;
                default:
                    // Unknown apps fall back to the Project base path rather than an empty string.
                    return this.SSIMSProjectBasePath;
            }
        }

        public static string MSProjectAddInPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\MS Project\Addins\ElvaZa";  } }
        public static string PowerPointAddInPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\Addins\MileVo"; } }
        public static string ExcelAddInPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\Excel\Addins\JalviLio"; } }
        
        public static string GetSSIAddInOfficeRegistryPath(AldeTixName appName)
        {
            switch( appName )
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return MSProjectAddInPath;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return ExcelAddInPath;
                case AldeTixName.SSI_Presentation_Pro:
                    return PowerPointAddInPath;
                default:
                    return string.Empty;
            }
        }
    }
}
