/*
 * Declares update contracts: a checker that returns update info from a local path or online, an
 * updater that checks, installs, downloads beta builds, writes a manifest location to the registry
 * and reports download progress, and a reader that parses update info from a stream or from text.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Net.NetworkInformation;
using Microsoft.Win32;
using CyraVik.Common;
using CyraVik.Common.Settings;
using System.Xml.Serialization;
using CyraVik.Common.FileServices;


namespace CyraVik.Common.Updates
{
    public interface ISSIUpdateChecker
    {
        BRASATECUpdateInfo CheckForUpdatesLocally(AldeTixName SSIAppName, Uri LocalPath);
        BRASATECUpdateInfo CheckForUpdatesOnline(AldeTixName SSIAppName);
    }


    public interface IAldeTixUpdater
    {
        bool CheckIfUpdatesAreAvailable();
        /// <summary>
        /// The tuple pairs a success flag with a string, and the caller supplies the action that
        /// closes files.
        /// </summary>
        Tuple<bool, string> InstallUpdates(Action CloseFilesFunction, bool ShowProgressBar = false);

        VSTOInstallationResult DownloadAndInstallBetaBuild(string betaBuildZipUrl, Action closeFilesFunction);

        bool UpdateVSTOAddinManifestLocationInRegistry(AppVersion versionInfo);

        BRASATECUpdateInfo UpdateInfo { get; }
        IAldeTix SSIApp { get; set; }

        /// <summary>
        /// Handlers receive the progress value as the int argument.
        /// </summary>
        event EventHandler<int> DownloadProgress;
    }


    public interface ISSIUpdatesFileReader
    {
        BRASATECUpdateInfo ReadUpdateInfoFile( StreamReader sr);

        BRASATECUpdateInfo ReadUpdateInfoFile(string text);
    }

    public enum VSTOInstallerWindowType
    {
        Nothing,
        Updated,
        Fail
    }

}
