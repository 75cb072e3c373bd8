using Microsoft.Office.Interop.MSProject;
using System;
using Exception = System.Exception;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace ElvaZa.CS.Utilities
{
    /// <summary>
    /// Moves downloaded update files from the "Application Files" folder under the install
    /// directory into place. It first closes the macro MPP files that Project holds open, because
    /// their locks would block overwriting.
    /// </summary>
    public class UpdatesFilePlacer
    {
        #region Methods 

        /// <summary>
        /// The two calls pass differently formatted names. This works because
        /// CloseCyraVikMPPFile matches names with Contains.
        /// </summary>
        public static void CloseSSIMPPFiles()
        {
            CloseCyraVikMPPFile("BRASATEC_Tools");
            CloseCyraVikMPPFile("BRASATEC_EVTools.mpp");
        }

        /// <summary>
        /// Copy update files to the install directory from the ClickOnce Application Files folder
        /// </summary>
        public static bool PlaceElvaZaFilesNoClickOnce(Dictionary<string, string> fileMap)
        {
            DirectoryInfo appFilesDirectory = new DirectoryInfo(Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, "Application Files"));
            var appFiles = appFilesDirectory.GetFiles();

            // An empty update folder counts as success. GetFiles throws if "Application Files"
            // does not exist.
            if (appFiles.Length == 0)
            {
                return true;
            }

            // Cleared when any file fails to copy or delete.
            var allUpdateFilesCopiedSuccessfully = true;

            foreach (var appFile in appFiles)
            {
                string targetPath = string.Empty;

                if (fileMap != null)
                {
                    // An exact file-name key takes priority. Otherwise the name is looked up again
                    // with the extension stripped by FileHelper.
                    if (fileMap.ContainsKey(appFile.Name))
                    {
                        targetPath = fileMap[appFile.Name];
                    }
                    else
                    {
                        string nameWithoutVersion = CyraVik.Common.FileServices.FileHelper.GetFileNameWithoutExtension(appFile.Name, appFile.Extension);
                        if (fileMap.ContainsKey(nameWithoutVersion))
                        {
                            targetPath = fileMap[nameWithoutVersion];
                        }
                    }
                }

                string destinationPath;
                // With no mapping, or a blank target, the file goes to the install directory root.
                // A mapped target is a subfolder relative to the install directory, and it is
                // created when absent.
                if (string.IsNullOrWhiteSpace(targetPath))
                {
                    destinationPath = Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, appFile.Name);
                }
                else
                {
                    destinationPath = Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, targetPath, appFile.Name);

                    var destinationFolder = Path.GetDirectoryName(destinationPath);
                    if (!Directory.Exists(destinationFolder))
                    {
                        Directory.CreateDirectory(destinationFolder);
                    }
                }

                // Each macro file is closed just before its replacement is copied, so an update
                // that does not include these files leaves them open.
                if (appFile.Name.Equals("BRASATEC_Tools.mpp", StringComparison.OrdinalIgnoreCase))
                {
                    CloseCyraVikMPPFile("BRASATEC_Tools");
                }

                if (appFile.Name.Equals("BRASATEC_EVTools.mpp", StringComparison.OrdinalIgnoreCase))
                {
                    CloseCyraVikMPPFile("BRASATEC_EVTools.mpp");
                }

                // Copy comes before delete, so a failed copy leaves the source file for a later
                // attempt. Exceptions are swallowed and the loop moves on to the next file.
                try
                {
                    // Copy the file to its destination, overwriting existing
                    appFile.CopyTo(destinationPath, true);

                    // Delete file in Application Files temporary ClickOnce folder
                    appFile.Delete();
                }
                catch (Exception)
                {
                    allUpdateFilesCopiedSuccessfully = false;
                }
            }

            return allUpdateFilesCopiedSuccessfully;
        }

        /// <summary>
        /// Closes BRASATEC_Tools.mpp and, if a setup executable is present, moves the ClickOnce 
        /// Application Files folder's files into the install directory
        /// </summary>
        public static bool PlaceElvaZaFilesClickOnce()
        {
            var installationFolder = Globals.ThisAddIn.BRASATECApp.InstallDirectory;
            DirectoryInfo appFilesDirectory = new DirectoryInfo(Path.Combine(installationFolder, "Application Files"));
            DirectoryInfo installDirectory = new DirectoryInfo(installationFolder);

            // Looks for the first file in the install folder whose path matches "*.exe*" and
            // contains "Setup", case-sensitive. The result is null when there is none.
            var clickOnceSetupFileName = Directory.GetFiles(installationFolder, "*.exe*").Where(f => f.Contains("Setup")).FirstOrDefault();

            var appFiles = appFilesDirectory.GetFiles();

            // The macro files are closed before the setup check, so they are closed even when the
            // method returns false.
            CloseCyraVikMPPFile("BRASATEC_Tools");
            CloseCyraVikMPPFile("BRASATEC_EVTools.mpp");

            // File.Exists returns false for null, so a missing setup file skips the copy and
            // reports failure.
            if (!File.Exists(clickOnceSetupFileName)) { return false; }

            foreach (var appFile in appFiles)
            {
                // Unlike the non-ClickOnce path, this ignores any mapping, copies only to the
                // install root, and lets exceptions propagate.
                appFile.CopyTo($"{installDirectory.FullName}{Path.DirectorySeparatorChar}{appFile.Name}", true);
                appFile.Delete();
            }

            return true;
        }

        /// <summary>
        /// Close BRASATEC_Tools.mpp and/or BRASATEC_EVTools.mpp to be able to replace the files
        /// </summary>
        /// <remarks>
        /// File locks prevent MS Project from replacing MPP during self-update
        /// </remarks>
        public static bool CloseCyraVikMPPFile(string fileName)
        {
            // The result stays true when no matching project is open. It becomes false only when a
            // match was found and closing it threw.
            var fileNotOpen = true;
            var mspApp = Globals.ThisAddIn.Application;
            Microsoft.Office.Interop.MSProject.Project mppFileObj = null;

            foreach (Microsoft.Office.Interop.MSProject.Project p in mspApp.Projects)
            {
                // Substring match, so "BRASATEC_Tools" also matches any project whose name contains
                // it. Only the first match is closed.
                if (p.Name.Contains(fileName))
                {
                    mppFileObj = p;
                    break;
                }
            }

            if (mppFileObj != null)
            {
                fileNotOpen = false;
                bool prevDisplayAlertsSetting = mspApp.DisplayAlerts;
                mspApp.ScreenUpdating = false;

                // Alerts are suppressed so closing without saving raises no prompt. The previous
                // setting is restored afterward, even on failure, because the exception is caught.
                mspApp.DisplayAlerts = false;
                try
                {
                    // Re-opening the file activates it, so FileCloseEx acts on this project rather
                    // than the active user project. pjDoNotSave discards any in-memory changes to
                    // the macro file.
                    mspApp.FileOpenEx(mppFileObj.FullName, true);
                    mspApp.FileCloseEx(PjSaveType.pjDoNotSave);
                    fileNotOpen = true;
                }
                catch (Exception)
                {
                }

                mspApp.ScreenUpdating = true;

                mspApp.DisplayAlerts = prevDisplayAlertsSetting;
            }

            return fileNotOpen;
        }

        #endregion
    }
}
