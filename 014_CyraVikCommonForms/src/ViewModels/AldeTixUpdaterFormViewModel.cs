/*
 * Drives the update dialog. It checks for a newer build on a worker thread and compares its build
 * date with the installed one. It can then download the release build, install a beta build from
 * BetaBuildZipURl, open release notes for the available or installed version, or compose a
 * beta-tester request email. Every command except BrowseToFileCommand observes IsBusy and is
 * disabled while it is set, and the three async handlers set it on entry and clear it at the end.
 * CheckOnline and CheckLocally act like radio buttons that mirror
 * SSIApp.UpdateSettings.UpdateMethod through the PropertyChanged handler. Download progress is
 * marshalled onto the UI dispatcher, and the owner handle from OnDialogOpened parents the download
 * result message boxes.
 */
using Microsoft.WindowsAPICodePack.Dialogs;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.Forms.Views;
using CyraVik.Common.TextServices;
using CyraVik.Common.Updates;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;

namespace CyraVik.Common.Forms.ViewModels
{
    public class AldeTixUpdaterFormViewModel : CommonViewModelBase, IDialogAware
    {

        #region Backing Fields

        /// <summary>
        /// The application object that every command goes through: update settings, installed
        /// version and build date, install directory, the updater's progress event, and the check,
        /// download and beta-install operations.
        /// </summary>
        private IAldeTix _ssiApp;
        private bool _isUpdateAvailable;
        private int _downloadProgress;
        private bool _hasCheckedForUpdates;
        private string _updateMessage;
        private bool _checkOnline;
        private bool _checkLocally;
        private bool _canViewAvailableVersionReleaseNotes;
        private string _availableVersion;
        /// <summary>
        /// Backs IsDownloadingReleaseBuild, which is true only while ExecuteDownloadUpdatesCommand
        /// awaits the download.
        /// </summary>
        private bool _isDownalodingReleaseBuild;
        private bool _isDownloadingBetaBuild;
        private bool _isCheckingForUpdate;        
        /// <summary>
        /// Set only through the BetaBuildZipURl property and passed as it stands to
        /// DownloadAndInstallBetaBuildAsync.
        /// </summary>
        private string _betaBuildZipUrl;
        /// <summary>
        /// Written only when a check finds a newer build whose release-notes link is an absolute
        /// http or https URL. Other outcomes keep the previous value, and it is null before any
        /// such check.
        /// </summary>
        private string _availableVersionReleaseNotesUrl;

        /// <summary>
        /// Null until OnDialogOpened receives an "OwnerHandle" parameter. It is the owner window of
        /// the download result message boxes.
        /// </summary>
        private CallingWindow _owner;

        #endregion Backing Fields

        #region Public properties

        /// <summary>
        /// Raised with an empty DialogResult only after a successful release download or beta
        /// install, which closes the dialog.
        /// </summary>
        public event Action<IDialogResult> RequestClose;
        public IAldeTix SSIApp { get { return _ssiApp; }  set { SetProperty(ref _ssiApp, value); } }
        public bool IsUpdateAvailable { get { return _isUpdateAvailable; } set { SetProperty(ref _isUpdateAvailable, value); } }
        public int DownloadProgress { get { return _downloadProgress; } set { SetProperty(ref _downloadProgress, value); } }
        public bool HasCheckedForUpdates { get { return _hasCheckedForUpdates; } set { SetProperty(ref _hasCheckedForUpdates, value); } }
        public string UpdateMessage { get { return _updateMessage; } set { SetProperty(ref _updateMessage, value); } }
        /// <summary>
        /// When set true, the PropertyChanged handler writes SSIUpdateMethod.Online to the settings
        /// and sets CheckLocally false.
        /// </summary>
        public bool CheckOnline 
        { 
            get { return _checkOnline; } 
            set 
            { 
                SetProperty(ref _checkOnline, value);
            } 
        }
        public bool CheckLocally 
        { 
            get { return _checkLocally; } 
            set 
            { 
                SetProperty(ref _checkLocally, value);
            } 
        }

        /// <summary>
        /// Set only by ExecuteCheckForUpdates. It is true when the newer build's release-notes link
        /// passed IsValidUrl.
        /// </summary>
        public bool CanViewAvailableVersionReleaseNotes 
        { 
            get { return _canViewAvailableVersionReleaseNotes; } 
            set { SetProperty(ref _canViewAvailableVersionReleaseNotes, value); } 
        }

        public string AvailableVersion { get { return _availableVersion; } set { SetProperty(ref _availableVersion, value); } }
        public bool IsDownloadingReleaseBuild { get { return _isDownalodingReleaseBuild; } set { SetProperty(ref _isDownalodingReleaseBuild, value); } }
        public bool IsDownloadingBetaBuild { get { return _isDownloadingBetaBuild; } set { SetProperty(ref _isDownloadingBetaBuild, value); } }
        public bool IsCheckingForUpdate { get { return _isCheckingForUpdate; } set { SetProperty(ref _isCheckingForUpdate, value); } }
        /// <summary>
        /// Bound from the view and read only by the beta download command.
        /// </summary>
        public string BetaBuildZipURl { get { return _betaBuildZipUrl; } set { SetProperty(ref _betaBuildZipUrl, value); } }


        #endregion Public properties

        /// <summary>
        /// InitializeComponents runs before the PropertyChanged subscription. SetRadioButtons can
        /// therefore set CheckOnline and CheckLocally from the saved method without the handler
        /// writing that method back into UpdateSettings.
        /// </summary>
        public AldeTixUpdaterFormViewModel(IAldeTix ssiApp)
        {
            SSIApp = ssiApp;
            InitializeComponents();

            // ObservesProperty re-raises CanExecuteChanged whenever IsBusy changes, so each
            // command's enabled state follows the busy flag.
            CheckForUpdatesCommand.ObservesProperty(() => IsBusy);
            DownloadUpdatesCommand.ObservesProperty(() => IsBusy);
            ViewAvailableVersionReleaseNotesCommand.ObservesProperty(() => IsBusy);
            ViewInstalledVersionReleaseNotesCommand.ObservesProperty(() => IsBusy);
            RequestToBecomeBetaTesterCommand.ObservesProperty(() => IsBusy);
            DownloadandInstallBetaBuildCommand.ObservesProperty(() => IsBusy);

            IsBusy = false;
            PropertyChanged += AldeTixUpdaterFormViewModel_PropertyChanged;
        }

        /// <summary>
        /// Keeps the two flags exclusive and the saved method in step. For example, setting
        /// CheckLocally true while CheckOnline is true writes SSIUpdateMethod.Locally and sets
        /// CheckOnline false. That raises this handler again for CheckOnline, but a false value
        /// matches no branch, so the recursion stops. Setting a flag false on its own changes
        /// neither the other flag nor the saved method.
        /// </summary>
        private void AldeTixUpdaterFormViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if(e.PropertyName == nameof(CheckOnline))
            {
                if (CheckOnline == true)
                {
                    SSIApp.UpdateSettings.UpdateMethod = SSIUpdateMethod.Online;
                    CheckLocally = false;
                }
            }

            if (e.PropertyName == nameof(CheckLocally))
            {
                if (CheckLocally == true)
                {
                    SSIApp.UpdateSettings.UpdateMethod = SSIUpdateMethod.Locally;
                    CheckOnline = false;
                }
            }
        }

        private void InitializeComponents()
        {
            Title = "Check for Updates";
            SetRadioButtons();
            // Progress from the updater reaches DownloadProgress for the view through this
            // subscription.
            SSIApp.AppUpdater.DownloadProgress += ApplicationUpdater_DownloadProgress;
            IsUpdateAvailable = false;
            HasCheckedForUpdates = false;
        }

        /// <summary>
        /// An UpdateMethod other than Online or Locally matches neither branch and leaves both
        /// flags at false.
        /// </summary>
        private void SetRadioButtons()
        {
            if (SSIApp.UpdateSettings.UpdateMethod == SSIUpdateMethod.Online)
            {
                CheckOnline = true;
                CheckLocally = false;
            }

            if (SSIApp.UpdateSettings.UpdateMethod == SSIUpdateMethod.Locally)
            {
                CheckOnline = false;
                CheckLocally = true;
            }
        }

        /// <summary>
        /// Downloads run inside Task.Run, so this event can arrive on a worker thread.
        /// Dispatcher.Invoke makes the assignment on the UI thread, and the worker waits until it
        /// completes.
        /// </summary>
        private void ApplicationUpdater_DownloadProgress(object sender, int e)
        {
            System.Windows.Application.Current.Dispatcher.Invoke(() => DownloadProgress = e);
        }

        #region Commands

        #region BrowseToFileCommand

        private DelegateCommand browseToFileCommand;

        public DelegateCommand BrowseToFileCommand =>
            browseToFileCommand ?? (browseToFileCommand = new DelegateCommand(ExecuteBrowseToFileCommand, CanExecuteBrowseToFileCommand));

        /// <summary>
        /// The dialog is a folder picker. The chosen path goes straight into
        /// UpdateSettings.LocalUpdatePath, and cancelling leaves the setting unchanged.
        /// </summary>
        void ExecuteBrowseToFileCommand()
        {
            CommonOpenFileDialog dialog = new CommonOpenFileDialog();
            dialog.IsFolderPicker = true;

            if (dialog.ShowDialog() == CommonFileDialogResult.Ok)
            {
                SSIApp.UpdateSettings.LocalUpdatePath = dialog.FileName;
            }
        }

        bool CanExecuteBrowseToFileCommand()
        {
            return true;
        }

        /// <summary>
        /// Accepts only absolute URLs with an http or https scheme. Null, a relative path such as
        /// "notes.html", or a file or mailto scheme all return false, which keeps the
        /// available-version release notes hidden.
        /// </summary>
        private bool IsValidUrl(string url)
        {
            // Check if the URL is valid
            if (Uri.TryCreate(url, UriKind.Absolute, out Uri uriResult)
                && (uriResult.Scheme == Uri.UriSchemeHttp || uriResult.Scheme == Uri.UriSchemeHttps))
            {
                return true;
            }

            return false;
        }

        #endregion BrowseToFileCommand

        #region CheckForUpdatesCommand

        private DelegateCommand _checkForUpdatesCommand;

        public DelegateCommand CheckForUpdatesCommand =>
            _checkForUpdatesCommand ?? (_checkForUpdatesCommand = new DelegateCommand(ExecuteCheckForUpdates, CanExecuteCheckForUpdates));

        /// <summary>
        /// Runs the check off the UI thread, then sets one of three states. An update is reported
        /// only when the found build date is strictly later than InstalledBuildDate, so an equal
        /// date counts as up to date. A null result means no update information was found.
        /// HasCheckedForUpdates, IsCheckingForUpdate and IsBusy are set last, after whichever
        /// branch ran.
        /// </summary>
        async void ExecuteCheckForUpdates()
        {
            IsBusy = true;
            IsCheckingForUpdate = true;
            BRASATECUpdateInfo updateInfo = await CheckForUpdatesAsync();

            if (updateInfo != null)
            {
                if(updateInfo.BuildDate > SSIApp.InstalledBuildDate)
                {
                    IsUpdateAvailable = true;
                    // AvailableVersion is assigned before the message below, which interpolates
                    // it.
                    AvailableVersion = updateInfo.CurrentVersion;

                    if(IsValidUrl(updateInfo.ReleaseNotesUrl))
                    {
                        CanViewAvailableVersionReleaseNotes = true;
                        _availableVersionReleaseNotesUrl = updateInfo.ReleaseNotesUrl;
                    }
                    else
                    {
                        CanViewAvailableVersionReleaseNotes = false;
                    }
                    UpdateMessage = $"Version {AvailableVersion} is available! Click the button to download";
                }
                else
                {
                    IsUpdateAvailable = false;
                    CanViewAvailableVersionReleaseNotes = false;
                    UpdateMessage = $"No updates are available.";
                }
            }
            else
            {
                IsUpdateAvailable = false;
                CanViewAvailableVersionReleaseNotes = false;
                UpdateMessage = $"No update information could be found.";
            }

            HasCheckedForUpdates = true;
            IsCheckingForUpdate = false;
            IsBusy = false;
        }

        private bool CanExecuteCheckForUpdates()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Runs SSIApp.CheckForUpdates on a thread-pool thread so the dialog stays responsive. The
        /// result returns to ExecuteCheckForUpdates through the await.
        /// </summary>
        Task<BRASATECUpdateInfo> CheckForUpdatesAsync()
        {
            return Task.Run(() => { return SSIApp.CheckForUpdates(); });
        }

        #endregion CheckForUpdatesCommand

        #region DownloadUpdatesCommand

        private DelegateCommand _downloadUpdatesCommand;

        public DelegateCommand DownloadUpdatesCommand =>
            _downloadUpdatesCommand ?? (_downloadUpdatesCommand = new DelegateCommand(ExecuteDownloadUpdatesCommand, CanExecuteDownloadUpdatesCommand));

        [STAThread]
        async void ExecuteDownloadUpdatesCommand()
        {
            IsBusy = true;
            IsDownloadingReleaseBuild = true;
            bool result = await DownloadUpdatesAsync();
            // Both flags clear and progress resets to 0 for either result. The dialog closes only
            // when DownloadUpdates reported success.
            IsDownloadingReleaseBuild = false;
            IsBusy = false;
            DownloadProgress = 0;
            if(result)
            {
                RequestClose?.Invoke(new DialogResult());
            }
        }

        private bool CanExecuteDownloadUpdatesCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Runs on a thread-pool thread through DownloadUpdatesAsync, so the message box is shown
        /// from that thread with _owner as its owner. Item1 of the tuple is the success flag: it
        /// picks the Information or Error icon and is returned to the caller. Item2 is the text
        /// shown.
        /// </summary>
        bool DownloadUpdates()
        {
            Tuple<bool, string> result = SSIApp.DownloadUpdates(false);
            System.Windows.Forms.IWin32Window windowOwner = _owner as CallingWindow;

            if (result.Item1)
            {
                System.Windows.Forms.MessageBox.Show(windowOwner, result.Item2, "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(windowOwner, result.Item2, "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            return result.Item1;
        }

        Task<bool> DownloadUpdatesAsync()
        {
            return Task.Run(() => { return DownloadUpdates(); });
        }
        

        #endregion DownloadUpdatesCommand

        #region ViewReleaseNotesCommand

        private DelegateCommand _viewAvailableVersionReleaseNotesCommand;

        public DelegateCommand ViewAvailableVersionReleaseNotesCommand =>
            _viewAvailableVersionReleaseNotesCommand ?? (_viewAvailableVersionReleaseNotesCommand = new DelegateCommand(ExecuteViewAvailableVersionReleaseNotesCommand, CanExecuteViewAvailableVersionReleaseNotesCommand));

        /// <summary>
        /// Opens the link saved by the most recent check that found a newer build with an http or
        /// https release-notes URL.
        /// </summary>
        void ExecuteViewAvailableVersionReleaseNotesCommand()
        {
            System.Diagnostics.Process.Start(_availableVersionReleaseNotesUrl);
        }

        private bool CanExecuteViewAvailableVersionReleaseNotesCommand()
        {
            return !IsBusy;
        }

        #endregion ViewReleaseNotesCommand

        #region ViewInstalledVersionReleaseNotesCommand

        private DelegateCommand _viewInstalledVersionReleaseNotesCommand;

        public DelegateCommand ViewInstalledVersionReleaseNotesCommand =>
            _viewInstalledVersionReleaseNotesCommand ?? (_viewInstalledVersionReleaseNotesCommand = new DelegateCommand(ExecuteViewInstalledVersionReleaseNotesCommand, CanExecuteViewInstalledVersionReleaseNotesCommand));

        /// <summary>
        /// Finds the installed version's notes on disk by walking three levels. It starts at
        /// InstallDirectory\Application Files and takes the first subfolder whose name contains the
        /// installed version formatted with '_' separators. It then takes the first file there
        /// whose name contains "releasenotes" in any letter case, such as "ReleaseNotes.html" or
        /// "app_RELEASENOTES.pdf". A missing folder, no subfolders, no matching subfolder or no
        /// matching file each shows the same error and returns.
        /// </summary>
        void ExecuteViewInstalledVersionReleaseNotesCommand()
        {
            AppVersion installedVersion = AppVersion.FromVersionString(SSIApp.InstalledVersion);
            string appFilesPath = Path.Combine(SSIApp.InstallDirectory, "Application Files");

            DirectoryInfo appFilesDirectory = new DirectoryInfo(appFilesPath);
            if(appFilesDirectory.Exists == false)
            {
                ShowInstalledVersionReleaseNotesError();
                return;
            }

            DirectoryInfo[] appFileSubDirectories = appFilesDirectory.GetDirectories();
            if(appFileSubDirectories.Length == 0)
            {
                ShowInstalledVersionReleaseNotesError();
                return;
            }

            // Look for the subdirectory that matches the version
            string versionString = installedVersion.ToString('_');
            DirectoryInfo currentVersionDirectory = appFileSubDirectories.FirstOrDefault(d => d.Name.Contains(versionString));
            if (currentVersionDirectory == null)
            {
                ShowInstalledVersionReleaseNotesError();
                return;
            }

            // Find the release notes file inside the matching subdirectory
            FileInfo releaseNotesFi = currentVersionDirectory.GetFiles().FirstOrDefault(fi => fi.Name.IndexOf("releasenotes", StringComparison.OrdinalIgnoreCase) >= 0);
            if (releaseNotesFi == null)
            {
                ShowInstalledVersionReleaseNotesError();
                return;
            }

            // Launch the release notes file
            Process.Start(releaseNotesFi.FullName);
        }

        /// <summary>
        /// Static and shown without an owner window, unlike the download result boxes, which are
        /// parented to _owner.
        /// </summary>
        private static void ShowInstalledVersionReleaseNotesError()
        {
            System.Windows.Forms.MessageBox.Show("Release Notes could not be found for the installed version", "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
        }

        private bool CanExecuteViewInstalledVersionReleaseNotesCommand()
        {
            return !IsBusy;
        }

        #endregion ViewInstalledVersionReleaseNotesCommand

        #region RequestToBecomeBetaTesterCommand

        private DelegateCommand _requestToBecomeBetaTesterCommand;

        public DelegateCommand RequestToBecomeBetaTesterCommand =>
            _requestToBecomeBetaTesterCommand ?? (_requestToBecomeBetaTesterCommand = new DelegateCommand(ExecuteRequestToBecomeBetaTesterCommand, CanExecuteRequestToBecomeBetaTesterCommand));

        void ExecuteRequestToBecomeBetaTesterCommand()
        {
            CreateAndLaunchBetaTesterRequestEmail();
        }

        private bool CanExecuteRequestToBecomeBetaTesterCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Builds a mailto: URL whose subject and body pass through Uri.EscapeDataString, so each
        /// space becomes %20 and each Windows line break becomes %0D%0A. UseShellExecute lets the
        /// shell hand the URL to the registered mail client.
        /// </summary>
        private void CreateAndLaunchBetaTesterRequestEmail()
        {
            // Recipient email address
            string recipientEmail = "ssi@cyravik.example";

            // Subject and body of the email
            string subject = "CYRAVIK BETA TESTER REQUEST";
            string body = "Name: [Your Name]" + Environment.NewLine +
                "Company: [Your Company]" + Environment.NewLine + Environment.NewLine +
                "Hello SSI Team," + Environment.NewLine + Environment.NewLine +
                "I would like to become a beta tester for CyraVik." + Environment.NewLine + Environment.NewLine +
                "Thanks!";

            // Create the mailto URL
            string mailtoUrl = $"mailto:{recipientEmail}?subject={Uri.EscapeDataString(subject)}&body={Uri.EscapeDataString(body)}";

            // Launch the default email client
            Process.Start(new ProcessStartInfo
            {
                FileName = mailtoUrl,
                UseShellExecute = true
            });
        }

        #endregion RequestToBecomeBetaTesterCommand

        #region DownloadandInstallBetaBuildCommand

        private DelegateCommand _downloadAndInstallBetaBuildCommand;

        public DelegateCommand DownloadandInstallBetaBuildCommand =>
            _downloadAndInstallBetaBuildCommand ?? (_downloadAndInstallBetaBuildCommand = new DelegateCommand(ExecuteDownloadAndInstallBetaBuildCommand, CanExecuteDownloadAndInstallBetaBuildCommand));

        /// <summary>
        /// Like the release download, this sets IsBusy, so the other commands are disabled
        /// while the beta build downloads and installs.
        /// </summary>
        [STAThread]
        async void ExecuteDownloadAndInstallBetaBuildCommand()
        {
            IsBusy = true;
            IsDownloadingBetaBuild = true;
            // The result box is shown on the UI thread after the await, so IsBusy and the disabled
            // commands last until the user dismisses it. Only then does progress reset and, on
            // success, the dialog close.
            VSTOInstallationResult result = await SSIApp.DownloadAndInstallBetaBuildAsync(BetaBuildZipURl);
            System.Windows.Forms.MessageBoxIcon resultIcon = result.Success ? System.Windows.Forms.MessageBoxIcon.Information : System.Windows.Forms.MessageBoxIcon.Error;
            System.Windows.Forms.MessageBox.Show(_owner, result.Message, "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, resultIcon);
            IsDownloadingBetaBuild = false;
            IsBusy = false;
            DownloadProgress = 0;

            if (result.Success)
            {
                RequestClose?.Invoke(new DialogResult());
            }
        }

        private bool CanExecuteDownloadAndInstallBetaBuildCommand()
        {
            return !IsBusy;
        }

        #endregion DownloadandInstallBetaBuildCommand

        #region Dialog Events

        /// <summary>
        /// Always true, so the dialog can be closed at any time, including while IsBusy is set.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {

        }

        /// <summary>
        /// With no parameters, or no IntPtr under "OwnerHandle", _owner stays null and the result
        /// message boxes open without an owner.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            if (parameters == null || parameters.Count == 0)
            {
                return;
            }

            if (parameters.TryGetValue("OwnerHandle", out IntPtr ownerHandle))
            {
                _owner = new CallingWindow { Handle = ownerHandle };
            }
        }

        #endregion Dialog Events

        #endregion Commands
    }
}
