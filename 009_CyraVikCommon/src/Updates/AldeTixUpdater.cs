/*
 * Checks for, downloads and installs add-in updates, either from the online update service or from
 * a local folder. CheckIfUpdatesAreAvailable must run first, because it stores the parsed update
 * info that InstallUpdates requires; DownloadAndInstallBetaBuild takes a zip URL directly instead.
 * Both install paths share DownloadExtractAndPlaceFiles, which downloads the zip into the
 * install's Application Files folder, extracts it there, runs the caller's close-files action and
 * moves top-level files to their mapped folders. They then point the add-in's Office registry
 * Manifest value at the .vsto file in a chosen Application Files subfolder. Downloader progress is
 * relayed through DownloadProgress, and BRASATECApp must be set before any call.
 */
using Microsoft.Win32;
using CyraVik.Common.API;
using CyraVik.Common.Logging;
using System;
using System.Linq;
using System.IO;
using System.Collections.Generic;
using CyraVik.Common.Registry;
using CyraVik.Common.Files;
using CyraVik.Common.TextServices;
using System.Windows.Forms;
using CyraVik.Common.FileServices;

namespace CyraVik.Common.Updates
{
    internal class AldeTixUpdater : IAldeTixUpdater
    {
        /// <summary>
        /// All collaborators are injected and never replaced; the downloader's progress event is
        /// wired once in the constructor.
        /// </summary>
        private readonly ISSILogger _logger;
        private readonly ISSIUpdateChecker _updateChecker;
        private readonly ISSIFileDownloader _fileDownloader;
        private readonly IZipFileExtractor _zipFileExtractor;
        private readonly IFileUnblocker _fileUnblocker;
        private readonly ISSIWebAPIService _brasatecWebApiService;

        /// <summary>
        /// Set only by CheckIfUpdatesAreAvailable. InstallUpdates requires it, and
        /// PlaceUpdatedCyraVikFiles reads its FileMap when it is present.
        /// </summary>
        private BRASATECUpdateInfo _updateInfo;
        public BRASATECUpdateInfo UpdateInfo
        {
            get => _updateInfo;
        }

        /// <summary>
        /// Supplies the app name, update settings, install directory, installed build date and user
        /// info that every operation reads, so it must be assigned before any method runs.
        /// </summary>
        public IAldeTix BRASATECApp { get; set; }
        /// <summary>
        /// The interface's SSIApp and BRASATECApp share one value, so setting either one sets both.
        /// </summary>
        IAldeTix IAldeTixUpdater.SSIApp { get => BRASATECApp; set => BRASATECApp = value; }

        public AldeTixUpdater(
            ISSILogger Logger,
            ISSIUpdateChecker UpdateChecker,
            ISSIFileDownloader FileDownloader,
            IZipFileExtractor ZipFileExtractor,
            ISSIWebAPIService BRASATECWebApiService,
            IFileUnblocker fileUnblocker)
        {
            _logger = Logger;
            _updateChecker = UpdateChecker;
            _fileDownloader = FileDownloader;
            _zipFileExtractor = ZipFileExtractor;
            _brasatecWebApiService = BRASATECWebApiService;
            _fileUnblocker = fileUnblocker;

            // Subscribed once here so progress from every download, online or beta, is forwarded
            // through DownloadProgress.
            _fileDownloader.DownloadProgressReported += _fileDownloader_DownloadProgressReported;
        }

        /// <summary>
        /// Re-raises the downloader's progress value with this updater as the sender; nothing
        /// happens when there are no subscribers.
        /// </summary>
        private void _fileDownloader_DownloadProgressReported(object sender, int e)
        {
            DownloadProgress?.Invoke(this, e);
        }

        public event EventHandler<int> DownloadProgress;

        /// <summary>
        /// Returns true only when an update info file was read and its build date is later than the
        /// installed one; the info is kept for InstallUpdates.
        /// </summary>
        public bool CheckIfUpdatesAreAvailable()
        {
            _logger.Log("CheckIfUpdatesAreAvailable() Method Called");

            // Online mode asks the checker for the app's published info. Any other mode needs a
            // non-blank LocalUpdatePath, which is turned into a Uri, so it must be absolute text
            // because new Uri throws on a relative path.
            if (BRASATECApp.UpdateSettings.UpdateMethod == SSIUpdateMethod.Online)
                _updateInfo = _updateChecker.CheckForUpdatesOnline(BRASATECApp.Name);
            else if (!string.IsNullOrWhiteSpace(BRASATECApp.UpdateSettings.LocalUpdatePath))
                _updateInfo = _updateChecker.CheckForUpdatesLocally(BRASATECApp.Name, new Uri(BRASATECApp.UpdateSettings.LocalUpdatePath));
            else
                _logger.Log("No local path was provided for local update.");

            if (_updateInfo == null)
            {
                _logger.Log("Update information file could not be found.");
                _updateInfo = null;
                return false;
            }

            // Only a strictly newer build counts: a published build date one day after the
            // installed one returns true, while the same date returns false.
            if (_updateInfo.BuildDate > BRASATECApp.InstalledBuildDate)
            {
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Installs available updates if present.
        /// Will forcibly close connections to Office applications if needed to update files associated with those connections.
        /// </summary>
        /// <param name="CloseFilesFunction">Function to run that closes Office file connections.</param>
        /// <param name="ShowProgressbar">Show a progressbar while downloading the updated files?</param>
        /// <returns>An boolean value denoting successful completion or not.</returns>
        public Tuple<bool, string> InstallUpdates(Action CloseFilesFunction, bool ShowProgressbar = false)
        {
            _logger.Log("InstallUpdates() Method Called");

            // InstallUpdates relies on the stored info for the zip location, the version and the
            // file map.
            if (_updateInfo == null)
            {
                _logger.Log("Update Info was not set. Call the CheckForUpdates method first to set it.");
                return new Tuple<bool, string>(false, "You need to check for updates before calling this method.");
            }

            _logger.Log("API URL = " + _brasatecWebApiService.CreateMaintananceAndSupportAPIUrl(BRASATECApp.UserInfo.UserEmail, "***"));

            #region Check if user is enrolled in M&S
            bool validM_S;
            try
            {
                // Any exception from the enrollment check, such as a failed connection, ends the
                // install before anything is downloaded. The exception text is only logged, and
                // the user gets the fixed message.
                validM_S = _brasatecWebApiService.CheckIfUserEnrolledInMaintananceAndSupport(BRASATECApp.UserInfo.UserEmail, BRASATECApp.UserInfo.LicenseKey);
            }
            catch (Exception ex)
            {
                _logger.Log($"Attempt to check the BRASATEC web server for user's M&S status FAILED.\n\nException Message: {ex.Message}");
                return new Tuple<bool, string>(false, "BRASATEC Maintenance and Support status could not not be verified, a connection to the BRASATEC server could not be established. See the log for error details or contact BRASATEC at support@vendor.example.");
            }

            // A server that answers but reports no active enrollment also stops the install before
            // any download.
            if (!validM_S)
            {
                _logger.Log($"M&S validation for user email {BRASATECApp.UserInfo.UserEmail}. unsuccessful. User not enrolled in M&S");
                return new Tuple<bool, string>(false, "Updates can only be downloaded by users enrolled in BRASATEC Maintenance and Support. Maintenance and Support is not currently active for your email address or license key. " + Environment.NewLine + "To enroll in BRASATEC Maintenance and Support, contact us at support@vendor.example.");
            }
            #endregion Check if user is enrolled in M&S

            // The download source follows the same setting used when checking; in local mode
            // DownloadZipFile is treated as a file path rather than a URL.
            bool downloadOnline = BRASATECApp.UpdateSettings.UpdateMethod == SSIUpdateMethod.Online;

            var downloadAndPlaceResults = DownloadExtractAndPlaceFiles(_updateInfo.DownloadZipFile, CloseFilesFunction, ShowProgressbar, downloadOnline);

            if (!downloadAndPlaceResults.Success)
            {
                _logger.Log(downloadAndPlaceResults.Message);
                return new Tuple<bool, string>(false, downloadAndPlaceResults.Message);
            }

            // Check that no registry keys remain; BRASATEC add-ins, including SquickSlide, need totally clean keys prior to updating.
            ClickOnceVSTOCleaner cleaner = new ClickOnceVSTOCleaner(_logger);
            // These clean-up calls run only after files were placed, so a failed download,
            // extraction or copy leaves the existing ClickOnce files and registry keys untouched.
            cleaner.DeleteClickOnceVstoFilesAtBaseDirectory(BRASATECApp.Name);
            cleaner.DeleteCyraVikVSTORegistryKeys(BRASATECApp.Name);

            // The version from the update info selects which Application Files subfolder holds the
            // new manifest.
            AppVersion versionInfo = AppVersion.FromVersionString(_updateInfo.CurrentVersion);

            if (!UpdateVSTOAddinManifestLocationInRegistry(versionInfo))
            {
                var failMessage = $"Update failed. {BRASATECApp.Name} could not be registered.";
                _logger.Log(failMessage);
                return new Tuple<bool, string>(false, failMessage);
            }

            // Success is reported only after both file placement and the registry update
            // succeeded.
            var successMessage = $"Success! {BRASATECApp.OfficeApplicationName.DescriptionAttr()} must be restarted for updates to take effect.";
            _logger.Log("Updated files placed");

            return new Tuple<bool, string>(true, successMessage);
        }

        /// <summary>
        /// Installs a build from any zip URL, with no enrollment check and no need to call
        /// CheckIfUpdatesAreAvailable first. Every outcome, including failures, comes back in the
        /// result object.
        /// </summary>
        public VSTOInstallationResult DownloadAndInstallBetaBuild(string betaBuildZipUrl, Action closeFilesFunction)
        {
            _logger.Log("DownloadAndInstallBetaBuild() Method Called");

            if (string.IsNullOrWhiteSpace(betaBuildZipUrl))
            {
                return new VSTOInstallationResult() { Success = false, Message = $"The URL provided was empty." };
            }

            // Check it's a valid absolute http(s) url that points to a zip file.
            if (!Uri.TryCreate(betaBuildZipUrl, UriKind.Absolute, out var uriResult)
                || uriResult.Scheme != Uri.UriSchemeHttp && uriResult.Scheme != Uri.UriSchemeHttps
                || !uriResult.AbsolutePath.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
            {
                // Reached when the text is not absolute, when the scheme is neither http nor https
                // (the && pair binds before ||), or when the path lacks a .zip ending. For
                // example, an ftp address ending in .zip and an https address ending in .exe both
                // stop here.
                return new VSTOInstallationResult() { Success = false, Message = $"The URL was not valid." };
            }

            // Beta builds are always fetched online and without a progress bar. If update info was
            // loaded earlier, its FileMap still guides file placement; otherwise every file goes
            // to the install root.
            var downloadAndPlaceResults = DownloadExtractAndPlaceFiles(betaBuildZipUrl, closeFilesFunction, false, true);

            if (!downloadAndPlaceResults.Success)
            {
                // The failure message from the shared download step is kept and given a
                // beta-specific prefix.
                downloadAndPlaceResults.Message = $"Beta build installation failed. {downloadAndPlaceResults.Message}";
                _logger.Log(downloadAndPlaceResults.Message);
                return downloadAndPlaceResults; 
            }

            // With no version to match, the most recently created Application Files subfolder is
            // taken as the one just extracted.
            if (!UpdateVSTOAddinManifestLocationInRegistry())
            {
                downloadAndPlaceResults.Success = false;
                downloadAndPlaceResults.Message = $"Beta build installation failed. {BRASATECApp.Name} could not be registered.";
                _logger.Log(downloadAndPlaceResults.Message);
                return downloadAndPlaceResults; 
            }

            downloadAndPlaceResults.Message = $"Success! {BRASATECApp.OfficeApplicationName.DescriptionAttr()} must be restarted for updates to take effect.";
            _logger.Log("Updated files placed");

            return downloadAndPlaceResults;
        }

        /// <summary>
        /// Returns a failed result with a user-facing message at the first step that fails. On
        /// success Message is left null, and callers fill it in.
        /// </summary>
        private VSTOInstallationResult DownloadExtractAndPlaceFiles(string zipFileUrl, Action closeFilesFunction, bool showProgressBar, bool downloadOnline)
        {
            // Download zip file to Application Files directory
            string zipFileName = Path.GetFileName(zipFileUrl);
            // For example, a URL ending in /pkg/Tool.zip with install directory C:\App is saved as
            // C:\App\Application Files\Tool.zip.
            string zipDestinationPath = Path.Combine(BRASATECApp.InstallDirectory, "Application Files", zipFileName);

            if (downloadOnline)
            {
                _fileDownloader.DownloadFileOnline(zipFileUrl, zipDestinationPath, showProgressBar);
            }
            else
            {
                // In local mode the "URL" is a file path, and a relative path resolves against the
                // process's current directory.
                var localSourcePath = Path.GetFullPath(zipFileUrl);
                _fileDownloader.DownloadFileLocally(localSourcePath, zipDestinationPath);
            }

            //Check to see if the download completed
            if (!File.Exists(zipDestinationPath))
            {
                // Whether the destination file exists is the only success signal taken from the
                // downloader here.
                _logger.Log("Update package could not be downloaded.");
                return new VSTOInstallationResult() { Success = false, Message = "Package could not be downloaded." };
            }

            // Verify the downloaded file is a zip file
            if (!string.Equals(Path.GetExtension(zipDestinationPath), ".zip", StringComparison.OrdinalIgnoreCase))
            {
                // This check matters mainly for update-info downloads, whose DownloadZipFile is
                // not validated beforehand; beta URLs were already required to end in .zip.
                _logger.Log("Downloaded file is not a zip file.");
                return new VSTOInstallationResult() { Success = false, Message = "Downloaded package was not a valid zip file." };
            }

            // Unblock downloaded zip file
            UnblockDownloadedUpdatePackage(zipDestinationPath);

            // Extract files from zip file into same directory zip file is in
            string directoryName = Path.GetDirectoryName(zipDestinationPath);
            _logger.Log($"Attempting to extract zip file: {zipDestinationPath} to {directoryName}");
            // Extracting into Application Files puts the archive's top-level files beside the zip
            // and its folders as subfolders. PlaceUpdatedCyraVikFiles moves the files, and the
            // registry step searches the subfolders.
            var extracted = _zipFileExtractor.ExtractToDirectory(zipDestinationPath, directoryName);

            if (!extracted)
            {
                // A failed extraction removes the downloaded zip, and any error during that delete
                // is ignored.
                TryDeleteFile(zipDestinationPath);
                _logger.Log("Update files could not be extracted correctly.");
                return new VSTOInstallationResult() { Success = false, Message = "Package files could not be extracted correctly." };
            }

            //Close handles to excel or project if needed
            closeFilesFunction?.Invoke();

            // Place updated BRASATEC Tools files in appropriate directories
            var placed = PlaceUpdatedCyraVikFiles();

            // Open files are closed only after extraction has succeeded, just before files are
            // overwritten. A false result means at least one copy failed, and files that were
            // already copied stay in their new places.
            if (!placed)
            {
                return new VSTOInstallationResult() { Success = false, Message = "Package files could not be placed correctly." };
            }

            return new VSTOInstallationResult() { Success = true };
        }

        /// <summary>
        /// Best-effort delete: any exception, such as a locked file, is swallowed.
        /// </summary>
        private void TryDeleteFile(string filePath)
        {
            try
            {
                if (File.Exists(filePath))
                {
                    File.Delete(filePath);
                }
            }
            catch (Exception) { /* Ignore */ }
        }

        /// <summary>
        /// Moves each top-level file of Application Files into the install directory, or into the
        /// subfolder that FileMap gives for it. Every file is attempted, and the method returns
        /// false if any copy failed.
        /// </summary>
        private bool PlaceUpdatedCyraVikFiles()
        {
            _logger.Log("PlaceUpdatedCyraVikFiles() method called.");

            // Cleanup downloaded files            
            DirectoryInfo extractLocation = new DirectoryInfo(Path.Combine(BRASATECApp.InstallDirectory, "Application Files"));
            // GetFiles is non-recursive, so extracted subfolders stay put for the manifest lookup.
            // The downloaded zip is itself a top-level file here and goes through the same
            // mapping.
            FileInfo[] files = extractLocation.GetFiles();            

            if (files.Length == 0)
            {             
                // An empty folder counts as success, so the caller continues to the registry step.
                return true; // No updated files to place; all good.
            }

            bool successfulCopy = true;            

            // UpdateInfo is null when no check ran, as in a beta install. No lookup then happens,
            // and every file goes to the install root.
            var fileMap = UpdateInfo?.FileMap;
            foreach (FileInfo file in files)
            {
                var placementDirectory = string.Empty;

                // The exact file name is tried first, then the name without its extension. For
                // Report.xltx with a map entry Report mapped to Templates, the second lookup
                // yields Templates.
                if (fileMap != null && !fileMap.TryGetValue(file.Name, out placementDirectory))
                {
                    // Maybe the file map didn't contain the full file name and only the name without the extension.
                    string fileNameWithoutExtension = FileHelper.GetFileNameWithoutExtension(file.Name, file.Extension);
                    fileMap.TryGetValue(fileNameWithoutExtension, out placementDirectory);
                }

                string destinationFileName;

                // No mapping, or a blank one, places the file directly in the install directory.
                if (string.IsNullOrWhiteSpace(placementDirectory))
                {                   
                    destinationFileName = Path.Combine(BRASATECApp.InstallDirectory, file.Name);
                }
                else
                {
                    // Example: with install directory C:\App and mapping Templates, the result is
                    // C:\App\Templates\Report.xltx; a nested mapping such as A\B works the same
                    // way.
                    destinationFileName = Path.Combine(BRASATECApp.InstallDirectory, placementDirectory, file.Name);
                    string destinationDirectory = Path.GetDirectoryName(destinationFileName);

                    if (!Directory.Exists(destinationDirectory))
                    {
                        // Directory doesn't exist? We'll create it quietly here, should they be missing. CopyTo will fail otherwise.
                        // This will ensure that updates are applied to the right locations, e.g, 'Templates'.
                        Directory.CreateDirectory(destinationDirectory);
                    }
                }

                try
                {               
                    // Overwrites any existing destination file, then removes the extracted copy.
                    // If either step throws, the failure is only logged and the loop moves on.
                    file.CopyTo(destinationFileName, true);
                    file.Delete();
                }
                catch (Exception)
                {
                    _logger.Log(file.Name + " could not be copied to " + destinationFileName);
                    successfulCopy = false;
                }
            }
            
            _logger.Log("Updated BRASATEC Tools files placed.");
            return successfulCopy;
        }

        /// <summary>
        /// Unblocking failures are logged and swallowed, so extraction goes ahead even when the zip
        /// could not be unblocked.
        /// </summary>
        private void UnblockDownloadedUpdatePackage(string destinationFullName)
        {
            _logger.Log("Attempting to unblock zip file " + destinationFullName);

            try
            {
                _fileUnblocker.Unblock(destinationFullName);
                _logger.Log("File unblocked successfully");
            }
            catch (Exception)
            {
                _logger.Log("File unsuccessfully unblocked");
            }
        }

        /// <summary>
        /// Finds the Application Files subfolder whose name contains the version and points the
        /// registry Manifest at its .vsto file. Returns false if the folder is missing or empty, if
        /// no name matches, or if the registry update fails.
        /// </summary>
        public bool UpdateVSTOAddinManifestLocationInRegistry(AppVersion versionInfo)
        {
            _logger.Log("UpdateVSTOAddinManifestLocationInRegistry(AppVersion) Method Called");

            var applicationFilesSubdirectories = GetApplicationFilesSubdirectories();

            if (applicationFilesSubdirectories == null)
            {
                return false;
            }

            string joinedVersion = versionInfo.ToString('_');
            // The test is a case-insensitive substring match, and the first match in
            // GetDirectories order wins. If the joined text were 2_1_0, a folder named Tool_2_1_0
            // would match.
            var appFilesDirectory = applicationFilesSubdirectories.FirstOrDefault
                (di => di.Name.IndexOf(joinedVersion, StringComparison.OrdinalIgnoreCase) >= 0);

            return UpdateVSTOManifestRegistryValue(appFilesDirectory);
        }        

        /// <summary>
        /// Used by beta installs, where no version is known.
        /// </summary>
        public bool UpdateVSTOAddinManifestLocationInRegistry()
        {
            _logger.Log("UpdateVSTOAddinManifestLocationInRegistry() Method Called");

            var directories = GetApplicationFilesSubdirectories();
            if (directories == null)
            {
                return false;
            }

            var appFilesDirectory = directories
                .OrderByDescending(d => d.CreationTime)
                .FirstOrDefault();

            return UpdateVSTOManifestRegistryValue(appFilesDirectory);
        }

        /// <summary>
        /// Logs and returns null when Application Files is missing or has no subfolders; both
        /// registry overloads turn that null into false.
        /// </summary>
        private DirectoryInfo[] GetApplicationFilesSubdirectories()
        {
            DirectoryInfo applicationFilesDirectory = new DirectoryInfo(Path.Combine(BRASATECApp.InstallDirectory, "Application Files"));

            if (!applicationFilesDirectory.Exists)
            {
                _logger.Log("ERROR: Application Files directory does not exist");
                return null;
            }

            DirectoryInfo[] directories = applicationFilesDirectory.GetDirectories();

            if (directories.Length == 0)
            {
                _logger.Log("ERROR: Application Files directory is empty");
                return null;
            }

            return directories;
        }

        /// <summary>
        /// Needs a non-null folder that contains a .vsto file and an existing add-in registry key;
        /// only then are Manifest and LoadBehavior written.
        /// </summary>
        private bool UpdateVSTOManifestRegistryValue(DirectoryInfo appFilesDirectory)
        {

            if (appFilesDirectory == null)
            {
                _logger.Log("ERROR: Application Files does not contain specified version files");
                return false;
            }

            // Only the folder's top-level files are searched, and the first .vsto found is used.
            var manifestFile = appFilesDirectory.GetFiles().FirstOrDefault
                (fi => fi.Extension.Equals(".vsto", StringComparison.OrdinalIgnoreCase));

            if (manifestFile == null || !manifestFile.Exists)
            {
                _logger.Log("ERROR: Add-in manifest file could not be found");
                return false;
            }

            // For C:\App\Application Files\Tool_2\Tool.vsto this yields file:\\\C:\App\Application
            // Files\Tool_2\Tool.vsto|vstolocal; the verbatim string keeps all three backslashes.
            string manifestFileNameForRegistry = $@"file:\\\{manifestFile.FullName}|vstolocal";

            // The key is opened only to confirm that the add-in is already registered, and it is
            // disposed before the values are written through RegistryHelper.
            using (RegistryKey key = SSIRegistryHelper.GetSSIAddInOfficeRegistryKey(BRASATECApp.Name))
            {
                if (key == null)
                {
                    _logger.Log("ERROR: Add-in has not been registered in the registry yet");
                    return false;
                }
            }

            try
            {
                // Both values go to the same add-in path. An exception from either write is logged
                // and returned as false, and a Manifest already written before a failing
                // LoadBehavior write stays in place.
                RegistryHelper.SaveRegistryKeyValue(SSIRegistryPaths.GetSSIAddInOfficeRegistryPath(BRASATECApp.Name), "Manifest", manifestFileNameForRegistry);
                RegistryHelper.SaveRegistryKeyValue(SSIRegistryPaths.GetSSIAddInOfficeRegistryPath(BRASATECApp.Name), "LoadBehavior", 3);
            }
            catch (Exception)
            {
                _logger.Log("ERROR: Manifest and LoadBehavior registry values were not able to be changed");
                return false;
            }

            _logger.Log("New Manifest registry value updated successfully");
            return true;
        }

        /// <summary>
        /// Launches the first file in the install directory matching *.vsto*, then waits for a
        /// VSTOInstaller process to appear and exit. A success result means only that such a
        /// process was seen and exited, not what it reported.
        /// </summary>
        private Tuple<bool, string> RunVSTOClickOnceSetup()
        {
            _logger.Log("RunVSTOClickOnceSetup() Method Called");

            Tuple<bool, string> result = new Tuple<bool, string>(false, "Updates could not be installed.");

            try
            {
                // Get the version of the .vsto that was downloaded (could be different from existing version)
                var fileName = Directory.GetFiles(BRASATECApp.InstallDirectory, "*.vsto*").FirstOrDefault();

                // If no file matches, fileName is null, so Process.Start throws and the catch
                // returns the failure result.
                _logger.Log("setup file path: " + fileName);

                // Start updating the add-in process.
                using (var vstoClickOnceProcess = System.Diagnostics.Process.Start(fileName))
                {
                    System.Diagnostics.Stopwatch sw = new System.Diagnostics.Stopwatch();
                    sw.Start();

                    // Give up to 20 seconds to wait for the install - 
                    // prevents an infinite loop should the Handle fail to become a valid pointer
                    // for some reason.
                    int waitAtMostFor = 20;

                    // Get the handle of the running process
                    // It's the handle of the VSTOInstaller process
                    System.Diagnostics.Process myProc = null;

                    // Polls in a tight loop with no sleep until a VSTOInstaller process exists or
                    // 20 seconds pass; any process with that name counts, not only one started
                    // here.
                    while (waitAtMostFor > sw.Elapsed.TotalSeconds)
                    {
                        myProc = System.Diagnostics.Process.GetProcessesByName("VSTOInstaller").FirstOrDefault();

                        if (myProc != null) break;
                    }

                    if (myProc != null)
                    {
                        // WaitForExit has no timeout, so this call blocks until the installer
                        // closes. If no process was found, the default failure result stands.
                        myProc.WaitForExit();
                        result = new Tuple<bool, string>(true, $"{BRASATECApp.OfficeApplicationName.DescriptionAttr()} must be restarted for BRASATEC Tools updates to take effect.");
                    }
                }
            }
            catch (Exception)
            {
                // Any exception, from launching the file or from querying processes, yields the
                // generic failure message.
                result = new Tuple<bool, string>(false, "Updates could not be installed.");
            }

            return result;
        }
    }
}
