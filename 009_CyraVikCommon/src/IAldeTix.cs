/*
 * Contract for one add-in's application object. It covers identity (name, product, Office host,
 * install scope), paths, logger, update settings and user info, plus activation, update checking
 * and downloading, and saving settings as JSON files. Initialize takes the app name, build date,
 * version and an action that closes files. Several results are Tuple<bool, string> pairs, and
 * downloading updates and installing a beta build each come in synchronous and Task-returning
 * forms. ActivateUser and RequestLicenseKeyByEmail repeat ISSILicenser's signatures.
 */
using CyraVik.Common.Licensing;
using CyraVik.Common.Logging;
using CyraVik.Common.Updates;
using System;
using System.Threading.Tasks;

namespace CyraVik.Common
{
    public interface IAldeTix
    {
        #region Properties

        string BaseRegistryPath { get; }

        string InstallDirectory { get; }

        string SSIUserAppDataDirectory { get; }

        DateTime InstalledBuildDate { get; set; }

        string InstalledVersion { get; set; }

        ISSILogger Logger { get; }

        AldeTixName Name { get; }
        bool NeedToCheckForUpdates { get; }
        /// <summary>
        /// Unlike NeedToCheckForUpdates, these two session flags have setters, so callers can set
        /// them.
        /// </summary>
        bool AlreadyCheckedForUpdatesThisSession { get; set; }
        bool AlreadyAskedForLicenseKeyThisSession { get; set; }

        OfficeApplicationName OfficeApplicationName { get; }

        SSIProductID ProductID { get; }

        SSIUpdateSettings UpdateSettings { get; }

        SSIUserInfo UserInfo { get; }

        IAldeTixUpdater AppUpdater { get; }

        InstallationType InstallationLevel { get; }

        #endregion Properties

        #region Methods

        ISSIActivationDetails ActivateUser(string LicenseKeyValue, string UserEmail);
        bool AskToDownloadUpdates();

        BRASATECUpdateInfo CheckForUpdates();

        Tuple<bool, string> CanUserCheckForUpdates();

        Tuple<bool, string> DownloadUpdates(bool ShowProgressBar = false);

        Task<Tuple<bool, string>> DownloadUpdatesAsync(bool ShowProgressBar = false);

        VSTOInstallationResult DownloadAndInstallBetaBuild(string betaBuildZipUrl);

        System.Threading.Tasks.Task<VSTOInstallationResult> DownloadAndInstallBetaBuildAsync(string betaBuildZipUrl);

        void Initialize(AldeTixName AppName, DateTime BuildDate, string Version, Action CloseFilesFunction);

        Tuple<bool, string> IsSSIAppOkayToUse();

        bool RequestLicenseKeyByEmail();
        bool SaveSettingsJsonFile<T>(T settingsObject, string settingsFolderName, string settingsName);
        #endregion Methods
    }
}
