/*
 * Static helpers that move downloaded update files into the add-in's install folder, close the
 * add-in's macro workbook in the running Excel, and run an update check with a prompt.
 * CheckForUpdates compares the available build date with the installed one and asks the user. It
 * then downloads and reports the outcome in a message box owned by the current Excel window.
 * PlaceJalviLioFiles copies files from the Application Files subfolder up into the install folder,
 * closing the workbook first when it is among them.
 */
using Microsoft.Office.Interop.Excel;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.Application;
using CyraVik.Common.Files;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.Updates;
using CyraVik.MSExcel.Utilities.Extensions;
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Application = Microsoft.Office.Interop.Excel.Application;

namespace JalviLio.Utilities
{
    public static class XlUpdateHelper
    {
        public static bool PlaceJalviLioFiles()
        {
            string instDir = Globals.ThisAddIn.BRASATECApp.InstallDirectory;
            var appFilesDir = new DirectoryInfo(Path.Combine(instDir, "Application Files"));
            var updateDir = new DirectoryInfo(instDir);
            // This picks the first executable in the install folder whose full path contains
            // "Setup", case-sensitively. When no such file exists, File.Exists is false, nothing
            // is moved and false is returned.
            string setupPath = Directory.GetFiles(instDir, "*.exe*").Where(f => f.Contains("Setup")).FirstOrDefault();
            FileInfo[] updatedFiles = appFilesDir.GetFiles();
            if (File.Exists(setupPath))
            {
                foreach (var file in updatedFiles)
                {
                    // The workbook is closed before its file is overwritten, since Excel keeps an
                    // open workbook's file in use.
                    if (file.Name == BRASATECExcelVBA.XLAM_FILE_NAME)
                        CloseXlam();

                    try
                    {
                        // Each file overwrites any existing copy and is then deleted from the
                        // staging folder. A failure on one file is only logged, the loop goes on,
                        // and the method still returns true.
                        file.CopyTo($"{updateDir.FullName}{Path.DirectorySeparatorChar}{file.Name}", true);
                        file.Delete();
                    }
                    catch (Exception)
                    {
                        Globals.ThisAddIn.BRASATECApp.Logger.Log($"updated {file.Name} could not be copied to {updateDir.FullName}");
                    }
                }
                return true;
            }
            return false;
        }

        public static void CloseXlam()
        {
            try
            {
                // Any failure, such as the workbook not being open, is swallowed, so callers can
                // invoke this unconditionally.
                Application xlApp = Globals.ThisAddIn.Application;
                ((_Workbook)xlApp.Workbooks[BRASATECExcelVBA.XLAM_FILE_NAME]).Close(Type.Missing, Type.Missing, Type.Missing);
            }
            catch (Exception)
            {
            }
        }

        public async static void CheckForUpdates(IAldeTix ssiApp)
        {
            BRASATECUpdateInfo info = ssiApp.CheckForUpdates();
            if (info != null)
            {
                // An update is offered only for a strictly newer build date; a null info offers
                // nothing.
                if (info.BuildDate > ssiApp.InstalledBuildDate)
                {
                    if (BRASATECUpdateAsker.Show(Globals.ThisAddIn.BRASATECApp.Name, info, Globals.ThisAddIn.Application.CurrentExcelWindow().Handle) == ButtonResult.Yes)
                    {
                        var updateResults = await ssiApp.DownloadUpdatesAsync(true);
                        // Item1 chooses the information or error icon, and Item2 is shown as the
                        // message text either way.
                        if (updateResults.Item1)
                        {
                            MessageBox.Show((IWin32Window)Globals.ThisAddIn.Application.CurrentExcelWindow(), updateResults.Item2, "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        else
                        {
                            MessageBox.Show((IWin32Window)Globals.ThisAddIn.Application.CurrentExcelWindow(), updateResults.Item2, "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }
            }
        }
    }
}
