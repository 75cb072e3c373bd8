using CyraVik.Common.Files;
using CyraVik.Common.Logging;
using Microsoft.Win32;
using System;
using System.IO;
using System.Linq;

namespace CyraVik.Common.Updates
{
    /// <summary>
    /// Removes what a ClickOnce install of an add-in leaves behind (its manifest in the base
    /// install folder and its VSTO solution records), so an update starts from clean keys.
    /// </summary>
    internal class ClickOnceVSTOCleaner
    {
        private const string VSTOSolutionMetadataPath = @"Software\Microsoft\VSTO\SolutionMetadata";
        private readonly ISSILogger _logger;

        public ClickOnceVSTOCleaner(ISSILogger logger)
        {
            _logger = logger;
        }

        public void DeleteClickOnceVstoFilesAtBaseDirectory(AldeTixName appName)
        {
            var manifest = Path.Combine(SSIFileHelper.GetSSIAddinBaseInstallDirectoryPath(appName), SSIFileHelper.GetSSIVstoFileName(appName));
            try
            {
                if (File.Exists(manifest)) File.Delete(manifest);
            }
            catch (Exception ex)
            {
                _logger.Log($"{manifest} could not be deleted: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes the VSTO solution records whose name points at the add-in's manifest file.
        /// </summary>
        public void DeleteCyraVikVSTORegistryKeys(AldeTixName appName)
        {
            var vstoFileName = SSIFileHelper.GetSSIVstoFileName(appName);
            try
            {
                using (var metadata = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(VSTOSolutionMetadataPath, true))
                {
                    if (metadata == null || string.IsNullOrEmpty(vstoFileName)) return;
                    foreach (var valueName in metadata.GetValueNames().Where(n => n.EndsWith(vstoFileName, StringComparison.OrdinalIgnoreCase)))
                    {
                        var solutionKey = metadata.GetValue(valueName) as string;
                        if (!string.IsNullOrWhiteSpace(solutionKey)) metadata.DeleteSubKeyTree(solutionKey, false);
                        metadata.DeleteValue(valueName, false);
                    }
                }
            }
            catch (Exception ex)
            {
                _logger.Log("VSTO registry keys could not be deleted: " + ex.Message);
            }
        }
    }
}
