using Microsoft.Win32;
using Newtonsoft.Json;
using Prism.Mvvm;
using CyraVik.Common.Files;
using CyraVik.Common.Globalization;
using CyraVik.Common.Logging;
using CyraVik.Common.Registry;
using CyraVik.Common.TextServices;
using CyraVik.Common.Updates;
using CyraVik.Common.FileServices;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;
using ProductInfoTuple = System.Tuple<CyraVik.Common.SSIProductID, System.Collections.Generic.Dictionary<CyraVik.Common.OfficeApplicationName, string>>;

namespace CyraVik.Common
{
    /// <summary>
    /// Class for storing information about the SSI Add-in, and performing addin tasks
    /// </summary>
    public class AldeTix : IAldeTix
    {
        #region Private Members

        /// <summary>
        /// The licenser
        /// </summary>
        private readonly Licensing.ISSILicenser _licenser;
        /// <summary>
        /// The _close files function
        /// </summary>
        private Action _closeFilesFunction; // will be converted to delegate with ptr to function for closing open files
        /// <summary>
        /// The _already showed days left before need to enter license key message
        /// </summary>
        private bool _alreadyShowedDaysLeftBeforeNeedToEnterLicenseKeyMessage;

        #endregion Private Members


        #region Public Members
        /// <summary>
        /// Initializes a new instance of the <see cref="AldeTix"/> class.
        /// </summary>
        public AldeTix()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AldeTix"/> class.
        /// </summary>
        /// <param name="Licenser">The licenser.</param>
        /// <param name="Updater">The updater.</param>
        /// <param name="AppLogger">The application logger.</param>
        public AldeTix(Licensing.ISSILicenser Licenser, IAldeTixUpdater Updater, Logging.ISSILogger AppLogger)
        {
            // The licenser and updater get a back-reference to this instance before anything else,
            // so both must be non-null; the parameterless constructor leaves them and the logger
            // null.
            _licenser = Licenser;
            _licenser.SSIApp = this;
            this.AppUpdater = Updater;
            this.AppUpdater.SSIApp = this;
            this.Logger = AppLogger;

            // Both session flags start false for every new instance, so a fresh add-in load will
            // check for updates and ask for a key again.
            AlreadyCheckedForUpdatesThisSession = false;
            AlreadyAskedForLicenseKeyThisSession = false;
        }

        /// <summary>
        /// Gets the name.
        /// </summary>
        /// <value>
        /// The name.
        /// </value>
        public AldeTixName Name { get; private set; }
        /// <summary>
        /// Gets the name.
        /// </summary>
        /// <value>
        /// The name.
        /// </value>
        public OfficeApplicationName OfficeApplicationName { get; private set; }
        /// <summary>
        /// Gets the name of the base registry path.
        /// </summary>
        /// <value>
        /// The name of the base registry path.
        /// </value>
        public string BaseRegistryPath { get; private set; }
        /// <summary>
        /// Gets the name of the install directory.
        /// </summary>
        /// <value>
        /// The name of the install directory.
        /// </value>
        public string InstallDirectory { get; private set; }
        /// <summary>
        /// Gets the name of the user application data directory.
        /// </summary>
        /// <value>
        /// The name of the user application data directory.
        /// </value>
        public string SSIUserAppDataDirectory { get; private set; }
        /// <summary>
        /// Gets the product identifier.
        /// </summary>
        /// <value>
        /// The product identifier.
        /// </value>
        public SSIProductID ProductID { get; private set; }

        /// <summary>
        /// Gets or sets the installed version.
        /// </summary>
        /// <value>
        /// The installed version.
        /// </value>
        public string InstalledVersion { get; set; }
        /// <summary>
        /// Gets or sets the installed build date.
        /// </summary>
        /// <value>
        /// The installed build date.
        /// </value>
        public DateTime InstalledBuildDate { get; set; }
        /// <summary>
        /// Gets a value indicating whether [need to check for updates].
        /// </summary>
        /// <value>
        /// <c>true</c> if [need to check for updates]; otherwise, <c>false</c>.
        /// </value>
        public bool NeedToCheckForUpdates => GetNeedToCheckForUpdates();

        /// <summary>
        /// Gets or sets a value indicating whether [already checked for updates this session].
        /// </summary>
        /// <value>
        /// <c>true</c> if [already checked for updates this session]; otherwise, <c>false</c>.
        /// </value>
        public bool AlreadyCheckedForUpdatesThisSession { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether [already asked for license key this session].
        /// </summary>
        /// <value>
        /// <c>true</c> if [already asked for license key this session]; otherwise, <c>false</c>.
        /// </value>
        public bool AlreadyAskedForLicenseKeyThisSession { get; set; }
        /// <summary>
        /// Gets the logger.
        /// </summary>
        /// <value>
        /// The logger.
        /// </value>
        public ISSILogger Logger { get; }
        /// <summary>
        /// Gets information about the user.
        /// </summary>
        public SSIUserInfo UserInfo { get; private set; }
        /// <summary>
        /// Gets the Update settings.
        /// </summary>
        /// <value>
        /// The Update Settings.
        /// </value>
        public SSIUpdateSettings UpdateSettings { get; private set; }
        /// <summary>
        /// Gets the application updater.
        /// </summary>
        /// <value>
        /// The application updater.
        /// </value>
        public IAldeTixUpdater AppUpdater { get; }
        /// <summary>
        /// Gets whether the add-in is installed for the current user or for the whole machine.
        /// </summary>
        public InstallationType InstallationLevel => IsInstalledAtMachineLevel() ? InstallationType.Machine : InstallationType.User;

        /// <summary>
        /// Sets the application information for the currently executing Add-in
        /// </summary>
        /// <param name="AppName">Name of the application.</param>
        /// <param name="BuildDate">The build date.</param>
        /// <param name="Version">The version.</param>
        public void Initialize(AldeTixName AppName, DateTime BuildDate, string Version, Action CloseFilesFunction)
        {
            // Save parameters
            this.Name = AppName;
            // Kept for the update and beta installers, which receive it so they can close open
            // files before installing.
            this._closeFilesFunction = CloseFilesFunction;

            // Stays empty if the name matches none of the cases below, and then the update
            // settings are read from an empty registry path.
            string UpdateSettingsBaseRegPath = string.Empty;
            switch (this.Name)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    this.BaseRegistryPath = SSIRegistryHelper.Paths.SSIMSProjectBasePath;
                    UpdateSettingsBaseRegPath = SSIRegistryHelper.Paths.SSIMSProjectUpdateSettingsPath;
                    this.ProductID = SSIProductID.CYRAVIKFORMICROSOFTPROJECT;
                    OfficeApplicationName = Common.OfficeApplicationName.MSProject;

                    break;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    this.BaseRegistryPath = SSIRegistryHelper.Paths.SSIMSExcelBasePath;
                    UpdateSettingsBaseRegPath = SSIRegistryHelper.Paths.SSIMSExcelUpdateSettingsPath;
                    this.ProductID = SSIProductID.CYRAVIKFORMICROSOFTEXCEL;
                    OfficeApplicationName = Common.OfficeApplicationName.MSExcel;

                    break;
                case AldeTixName.SSI_Presentation_Pro:
                    this.BaseRegistryPath = SSIRegistryHelper.Paths.MelreNiaProBasePath;
                    UpdateSettingsBaseRegPath = SSIRegistryHelper.Paths.MelreNiaProUpdateSettingsPath;
                    this.ProductID = SSIProductID.MILEVO;
                    OfficeApplicationName = Common.OfficeApplicationName.PowerPoint;

                    break;
            }

            // The install directory depends only on the name, so it is found even for names the
            // switches do not handle.
            this.InstallDirectory = SSIFileHelper.GetSSIAddinBaseInstallDirectoryPath(this.Name);

            // The Project add-in uses the shared base folder itself, while Excel and PowerPoint
            // each get a subfolder under it, so their logs and data stay apart.
            switch (this.Name)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    this.SSIUserAppDataDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    SSIFileHelper.CyraVikBaseDirectoryName);
                    break;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    this.SSIUserAppDataDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    SSIFileHelper.CyraVikBaseDirectoryName, SSIFileHelper.JalviLioDirectoryName);
                    break;
                case AldeTixName.SSI_Presentation_Pro:
                    this.SSIUserAppDataDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    SSIFileHelper.CyraVikBaseDirectoryName, SSIFileHelper.MelreNiaProDirectoryName);
                    break;
            }

            // Start the Logger and delete old log files
            this.Logger.Initialize(new DirectoryInfo(Path.Combine(this.SSIUserAppDataDirectory
                                                                , "Logs")));
            // Old logs are removed before logging starts, so this session's new log is not among
            // those deleted.
            this.Logger.DeleteOldLogs();
            this.Logger.Start("");
            this.Logger.Log("Initializing " + AppName.DescriptionAttr());

            // Setup Registry Keys
            this.Logger.Log("Setting up Registry Keys");
            // The registry keys are set up before the version, user info and update settings below
            // read or write under them.
            SSIRegistryHelper.SetupSSIAppRegistryKeys(this.Name);

            // Save the version so we know where to check for updates
            this.InstalledVersion = Version;
            // Only the date part of the build date is kept in memory, while the registry gets it
            // as month-day-year; for example 3 July 2024 is saved as "07-03-2024".
            this.InstalledBuildDate = BuildDate.Date;
            RegistryHelper.SaveRegistryKeyValue(this.BaseRegistryPath, AldeTixRegistryValue.Version.ToString(), Version);
            RegistryHelper.SaveRegistryKeyValue(this.BaseRegistryPath, AldeTixRegistryValue.BuildDate.ToString(), BuildDate.ToString("MM-dd-yyyy"));

            // Get User info
                  this.Logger.Log("Getting User Info");

            // Reading the user info also writes the first use date if none was stored, so the
            // trial clock starts at the first initialization.
            this.UserInfo = new SSIUserInfo(this.BaseRegistryPath, this.Name);

            // Get Update settings
                  this.Logger.Log("Getting Update Settings");

            this.UpdateSettings = new SSIUpdateSettings(UpdateSettingsBaseRegPath);
            // A machine-wide install turns updating off for this session, overriding whatever the
            // registry holds, because the user is not expected to replace machine files.
            if (this.IsInstalledAtMachineLevel()==true)
            {
                // This assignment raises the property-changed event, so Disabled is also written
                // back to the update settings in the registry.
                this.UpdateSettings.UpdateMethod = SSIUpdateMethod.Disabled;
            }
            
        }

        private bool IsInstalledAtMachineLevel()
        {
            // The paths are tried in order, current-user first, and the first key that exists
            // decides; if both hives hold a manifest, the install counts as per-user.
            foreach (var (hive, path) in GetCandidatePaths())
            {
                using (var key = RegistryHelper.GetRegistryKey(path))
                {
                    if (key != null)
                        return hive == RegistryHive.LocalMachine;
                }
            }
            // No manifest key in any hive is treated as a per-user install.
            return false;
        }
        private IEnumerable<(RegistryHive, string)> GetCandidatePaths()
        {
            switch (this.Name)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return new[]
                    {
                        (RegistryHive.CurrentUser, SSIRegistryHelper.CyraVikForMSP_HKCU32_ManifestPath),
                        (RegistryHive.CurrentUser, SSIRegistryHelper.CyraVikForMSP_HKCU64_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.CyraVikForMSP_HKLM32_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.CyraVikForMSP_HKLM64_ManifestPath)
                    };
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return new[]
                    {
                        (RegistryHive.CurrentUser, SSIRegistryHelper.CyraVikForMSE_HKCU32_ManifestPath),
                        (RegistryHive.CurrentUser, SSIRegistryHelper.CyraVikForMSE_HKCU64_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.CyraVikForMSE_HKLM32_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.CyraVikForMSE_HKLM64_ManifestPath)
                    };
                case AldeTixName.SSI_Presentation_Pro:
                    return new[]
                    {
                        (RegistryHive.CurrentUser, SSIRegistryHelper.MelreNiaPro_HKCU32_ManifestPath),
                        (RegistryHive.CurrentUser, SSIRegistryHelper.MelreNiaPro_HKCU64_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.MelreNiaPro_HKLM32_ManifestPath),
                        (RegistryHive.LocalMachine, SSIRegistryHelper.MelreNiaPro_HKLM64_ManifestPath)
                    };
                default:
                    // Unknown names yield no paths, so they always count as per-user installs.
                    return Array.Empty<(RegistryHive, string)>();
            }
        }

        /// <summary>
        /// Determines whether [is SSI application ok to use].
        /// </summary>
        /// <returns>
        /// This method returns True along with a message about the license key
        ///  if the user is within the trial period or if the user has entered a valid license key.  Else it
        /// returns false with a message.
        /// </returns>
        public Tuple<bool, string> IsSSIAppOkayToUse()
        {
            bool OkayToUse = true;
            string message = string.Empty;

            // A stored licence key skips every trial check and returns true with an empty message.
            if (string.IsNullOrWhiteSpace(this.UserInfo.LicenseKey))
            {
                if (Licensing.SSITrialHelper.IsUserIsWithinTrialPeriod(this.Name))
                {
                    OkayToUse = true;
                    int DaysLeft = Licensing.SSITrialHelper.GetDaysLeftInTrialPeriod(this.Name);
                    // Zero days left means today is the final trial day, which is still allowed;
                    // running out of trial is handled by the else branch below.
                    switch (DaysLeft)
                    {
                        case 0:
                            message = "This is the last day you can use " + this.Name.DescriptionAttr() + " before you must enter a license key. Would you like to enter a key now?";
                            break;
                        case 1:
                            message = "You can use " + this.Name.DescriptionAttr() + " for 1 more day before you must enter a license key. Would you like to enter a key now?";
                            break;
                        default:
                            // With more than ten days left, a message is shown only on the day of
                            // first use and only if neither a licence key nor a trial key is
                            // stored; otherwise the message stays empty.
                            if (DaysLeft <= 10
                                || ((this.UserInfo.FirstUseDate.Date == DateTime.Today.Date)
                                && (string.IsNullOrWhiteSpace(this.UserInfo.LicenseKey))
                                && (string.IsNullOrWhiteSpace(this.UserInfo.TrialLicenseKey)))
                                )
                            {
                                message = "You can use " + this.Name.DescriptionAttr() + " for " + DaysLeft + " more day before you must enter a license key. Would you like to enter a key now?";
                            }
                            break;
                    }
                }
                else
                {
                    // An empty message means there is nothing to show the user; a false result
                    // always comes with a prompt to enter a key.
                    OkayToUse = false;
                    message = "You must enter a license key to continue to use " + this.Name.DescriptionAttr() + " Would you like to enter a key now?";
                }
            }

            return new Tuple<bool, string>(OkayToUse, message);
        }

        /// <summary>
        /// Activates the user.
        /// Returns something with an enumeration, a license key, a message and exception
        /// </summary>
        /// <param name="LicenseKeyValue">The license key value.</param>
        /// <param name="UserEmail">The user email.</param>
        /// <returns></returns>
        public Licensing.ISSIActivationDetails ActivateUser(string LicenseKeyValue, string UserEmail)
        {
            return this._licenser.ActivateUser(LicenseKeyValue, UserEmail);
        }

        /// <summary>
        /// Requests the license key by email.
        /// </summary>
        /// <returns></returns>
        public bool RequestLicenseKeyByEmail()
        {
            return this._licenser.RequestLicenseKeyByEmail();
        }


        /// <summary>
        /// Determines whether this user can download updates.
        /// </summary>
        /// <returns></returns>
        public Tuple<bool, string> CanUserCheckForUpdates()
        {
            // A missing licence key is checked first, so an unlicensed user sees the activation
            // message even when updates are disabled.
            if (string.IsNullOrWhiteSpace(this.UserInfo.LicenseKey))
            {
                string Message = "You must activate " + this.Name.DescriptionAttr() + " to check for updates." + Environment.NewLine +
                    "you can activate by clicking the Enter License Key button on the " + this.Name.DescriptionAttr() + " ribbon";

                return new Tuple<bool, string>(false, Message);
            }
            else if (this.UpdateSettings.UpdateMethod == SSIUpdateMethod.Disabled)
            {
                string Message = "Checking for updates for " + this.Name.DescriptionAttr() + " has been disabled by your system administrator.";

                return new Tuple<bool, string>(false, Message);
            }
            else
            {
                return new Tuple<bool, string>(true, string.Empty);
            }
        }

        /// <summary>
        /// Gets a value indicating whether [need to check for updates].
        /// </summary>
        /// <value>
        /// <c>true</c> if [need to check for updates]; otherwise, <c>false</c>.
        /// </value>
        private bool GetNeedToCheckForUpdates()
        {
            // Any frequency not listed here, such as an out-of-range value read from the registry,
            // means no automatic check.
            if (this.UpdateSettings.UpdateFrequency == SSIUpdateFrequency.Always)
            {
                return true;
            }
            else if (this.UpdateSettings.UpdateFrequency == SSIUpdateFrequency.Weekly)
            {
                // Compares whole dates: a check on the 1st makes the next weekly check due from
                // the 8th.
                return (DateTime.Today >= this.UpdateSettings.LastTimeChecked.AddDays(7));
            }
            else if (this.UpdateSettings.UpdateFrequency == SSIUpdateFrequency.Monthly)
            {
                // AddMonths clamps to the end of shorter months, so a check on 31 January becomes
                // due on 28 or 29 February.
                return (DateTime.Today >= this.UpdateSettings.LastTimeChecked.AddMonths(1));
            }
            else if (this.UpdateSettings.UpdateFrequency == SSIUpdateFrequency.OnlyWhenIAsk)
            {
                return false;
            }

            return false;
        }

        /// <summary>
        /// Checks for updates.
        /// </summary>
        /// <returns></returns>
        public BRASATECUpdateInfo CheckForUpdates()
        {
            // The check date and session flag are set even if the updater finds nothing, so a
            // failed check still counts for the frequency rules.
            this.AppUpdater.CheckIfUpdatesAreAvailable();
            // Setting this property writes the date to the registry at once through the
            // property-changed handler.
            this.UpdateSettings.LastTimeChecked = DateTime.Today;
            this.AlreadyCheckedForUpdatesThisSession = true;
            return this.AppUpdater.UpdateInfo;
        }

        /// <summary>
        /// Asks to download updates.
        /// </summary>
        /// <returns></returns>
        public bool AskToDownloadUpdates()
        {
            // Saying No shows a second box on how to update by hand, so this call always shows at
            // least one dialog.
            DialogResult Result = MessageBox.Show("A newer version of " + this.Name.DescriptionAttr() + " is available. Would you like to update?"
                                     , this.Name.DescriptionAttr()
                                     , MessageBoxButtons.YesNo
                                     , MessageBoxIcon.Information);

            if (Result == DialogResult.Yes)
            {
                return true;
            }

            MessageBox.Show("You can check for and download updates for " + this.Name.DescriptionAttr() + " by clicking the Check for Updates button in the Help and Support group on the ribbon"
                                     , this.Name.DescriptionAttr()
                                     , MessageBoxButtons.OK
                                     , MessageBoxIcon.Information);
            return false;
        }

        /// <summary>
        /// Downloads the updates.
        /// </summary>
        /// <returns></returns>
        public Task<Tuple<bool, string>> DownloadUpdatesAsync(bool ShowProgressBar = false)
        {
            // Runs on a thread-pool thread; the close-files callback and any progress UI then run
            // off the UI thread.
            return Task.Run(() =>
            {
                return DownloadUpdates(ShowProgressBar);
            });
        }

        /// <summary>
        /// Downloads the updates.
        /// </summary>
        /// <returns></returns>
        public Tuple<bool, string> DownloadUpdates(bool ShowProgressBar = false)
        {
            return this.AppUpdater.InstallUpdates(this._closeFilesFunction, ShowProgressBar);
        }

        public VSTOInstallationResult DownloadAndInstallBetaBuild(string betaBuildZipUrl)
        {
            return AppUpdater.DownloadAndInstallBetaBuild(
                betaBuildZipUrl,
                _closeFilesFunction
            );
        }
        public Task<VSTOInstallationResult> DownloadAndInstallBetaBuildAsync(string betaBuildZipUrl)
        {
            return Task.Run(() =>
                DownloadAndInstallBetaBuild(betaBuildZipUrl)
            );
        }
        /// <summary>
        /// The file goes to Settings\&lt;folder&gt;\&lt;name&gt;.json under the install directory;
        /// false means the path was rejected or any step threw, such as a missing folder or no
        /// write access.
        /// </summary>
        public bool SaveSettingsJsonFile<T>(T settingsObject, string settingsFolderName, string settingsName)
        {
            try
            {
                string relativeSettingsPath = Path.Combine("Settings", settingsFolderName, $"{settingsName}.json");
                string fullFilePath;
                // The settings file is written only when the helper gives back a path it accepts
                // for the install directory.
                if (!FileHelper.GetSafePath(InstallDirectory, relativeSettingsPath, out fullFilePath))
                {
                    return false;
                }
                var jsonObject = JsonConvert.SerializeObject(settingsObject, Formatting.Indented);
                // Overwrites any existing file with the same name.
                File.WriteAllText(fullFilePath, jsonObject);


                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion Public Members
        #region Protected Members



        #endregion Protected Members.
    }

    /// <summary>
    /// Class for getting and setting SSI User settings
    /// </summary>
    public class SSIUserInfo : BindableBase
    {
        #region Private Members

        /// <summary>
        /// Initializes a new instance of the <see cref="SSIUserInfo"/> class.
        /// </summary>
        /// <param name="RegistryPath">The registry path.</param>
        /// <param name="AppName">Name of the application.</param>
        public SSIUserInfo(string RegistryPath, AldeTixName AppName)
        {
            this._registryPath = RegistryPath;
            this._appName = AppName;

            // Missing values read as empty strings rather than null, which the whitespace checks
            // elsewhere depend on.
            this.LicenseKey = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath, AldeTixRegistryValue.LicenseKey.ToString(), string.Empty);
            this.TrialLicenseKey = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath, AldeTixRegistryValue.TrialLicenseKey.ToString(), string.Empty);
            this.UserEmail = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath, AldeTixRegistryValue.UserEmail.ToString(), string.Empty);

            // With no stored value, today's date is used, written year-month-day, then converted
            // to the US month-day-year form for parsing.
            string FirstUseDate = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath
                                                                            , AldeTixRegistryValue.FirstUseDate.ToString()
                                                                            , DateTime.Today.ToString("yyyy-MM-dd", new CultureInfo("en-US")));
            FirstUseDate = GlobalizationManager.ConvertDateToUSFormat(FirstUseDate);
            this.FirstUseDate = DateTime.ParseExact(FirstUseDate, "MM-dd-yyyy", new CultureInfo("en-US"));

            // Save the first use date, just in case it has not been set yet
            RegistryHelper.SaveRegistryKeyValue(this._registryPath, AldeTixRegistryValue.FirstUseDate.ToString()
                                                                  , this.FirstUseDate.ToString("yyyy-MM-dd", new CultureInfo("en-US")));

            // Saving is switched on only after the initial load, so reading from the registry does
            // not trigger writes through the handler.
            this.SaveUserInfoOnPropertyChanged = true;

            // Register event for when any of the properties updates
            this.PropertyChanged += this.SSIUserInfo_PropertyChanged;
        }

        /// <summary>
        /// Handles the PropertyChanged event of the SSIUserInfo control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void SSIUserInfo_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (this.SaveUserInfoOnPropertyChanged)
            {
                // Save data to the registry
                if (e.PropertyName == "LicenseKey")
                {
                    // The licence key and email go through SaveUserInfo, which may write to
                    // several products' paths; the trial key and first use date are saved only
                    // under this add-in's own path.
                    this.SaveUserInfo(AldeTixRegistryValue.LicenseKey, this.LicenseKey);
                }
                if (e.PropertyName == "TrialLicenseKey")
                {
                    RegistryHelper.SaveRegistryKeyValue(this._registryPath, AldeTixRegistryValue.TrialLicenseKey.ToString(), this.TrialLicenseKey);
                }
                if (e.PropertyName == "UserEmail")
                {
                    this.SaveUserInfo(AldeTixRegistryValue.UserEmail, this.UserEmail);
                }
                if (e.PropertyName == "FirstUseDate")
                {
                    RegistryHelper.SaveRegistryKeyValue(this._registryPath, AldeTixRegistryValue.FirstUseDate.ToString(), this.FirstUseDate.ToString("yyyy-MM-dd", new CultureInfo("en-US")));
                }
            }
        }

        /// <summary>
        /// Saves the user information.
        /// </summary>
        /// <param name="regVal">The reg value.</param>
        /// <param name="val">The value.</param>
        private void SaveUserInfo(AldeTixRegistryValue regVal, string val)
        {
            // Only the licence key, trial key and email are shared across products; any other
            // value is ignored here.
            if (regVal == AldeTixRegistryValue.LicenseKey
                || regVal == AldeTixRegistryValue.TrialLicenseKey
                || regVal == AldeTixRegistryValue.UserEmail)
            {
                SSIProductID id = Licensing.SSIProductIDHelper.GetSSIProductID(this._appName);
                switch (id)
                {
                    // Bundle products write the same value to all three add-ins' paths, so one
                    // activation covers every add-in.
                    case SSIProductID.CYRAVIKBUNDLE:
                    case SSIProductID.SSIHARRISPACKAGE:
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Tools_For_MSProject), regVal.ToString(), val);
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Presentation_Pro), regVal.ToString(), val);
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Tools_For_MSExcel), regVal.ToString(), val);
                        break;
                    case SSIProductID.CYRAVIKFORMICROSOFTPROJECT:
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Tools_For_MSProject), regVal.ToString(), val);
                        break;
                    case SSIProductID.MILEVO:
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Presentation_Pro), regVal.ToString(), val);
                        break;
                    case SSIProductID.CYRAVIKFORMICROSOFTEXCEL:
                        RegistryHelper.SaveRegistryKeyValue(SSIRegistryHelper.Paths.GetSSIAppBasePath(AldeTixName.SSI_Tools_For_MSExcel), regVal.ToString(), val);
                        break;
                }
            }
        }

        #endregion Private Members

        #region Public Members

        /// <summary>
        /// Gets or sets the license key.
        /// </summary>
        /// <value>
        /// The license key.
        /// </value>
        public string LicenseKey
        {
            get { return this._licenseKey; }
            set { this.SetProperty(ref this._licenseKey, value, "LicenseKey"); }
        }

        /// <summary>
        /// Gets or sets the trial license key.
        /// </summary>
        /// <value>
        /// The trial license key.
        /// </value>
        public string TrialLicenseKey
        {
            get { return this._trialLicenseKey; }
            set { this.SetProperty(ref this._trialLicenseKey, value, "TrialLicenseKey"); }
        }

        /// <summary>
        /// Gets or sets the email.
        /// </summary>
        /// <value>
        /// The email.
        /// </value>
        public string UserEmail
        {
            get { return this._userEmail; }
            set { this.SetProperty(ref this._userEmail, value, "UserEmail"); }
        }

        /// <summary>
        /// Gets or sets the first use date.
        /// </summary>
        /// <value>
        /// The first use date.
        /// </value>
        public DateTime FirstUseDate
        {
            get { return this._firstUseDate; }
            set { this.SetProperty(ref this._firstUseDate, value, "FirstUseDate"); }
        }

        /// <summary>
        /// Gets or sets a value indicating whether changed properties are saved to the registry.
        /// </summary>
        /// <value>
        ///   <c>true</c> if changes are saved; otherwise, <c>false</c>.
        /// </value>
        public bool SaveUserInfoOnPropertyChanged { get; set; }

        #endregion Public Members

        #region Private Members

        /// <summary>
        /// The _registry path
        /// </summary>
        private string _registryPath;
        /// <summary>
        /// The _app name
        /// </summary>
        private AldeTixName _appName;
        /// <summary>
        /// The _license key
        /// </summary>
        private string _licenseKey;
        /// <summary>
        /// The _trial license key
        /// </summary>
        private string _trialLicenseKey;
        /// <summary>
        /// The _user email
        /// </summary>
        private string _userEmail;
        /// <summary>
        /// The _first use date
        /// </summary>
        private DateTime _firstUseDate;

        #endregion Private Members
    }
}
