/*
 * Holds the parsed update-info file that the updater uses to decide on, fetch and place an update.
 */
using System;
using System.Collections.Generic;

namespace CyraVik.Common.Updates
{
    public class BRASATECUpdateInfo
    {
        public string CurrentVersion { get; set; }
        public DateTime BuildDate { get; set; }
        
        // New zip files
        public string DownloadZipFile { get; set; }
        /// <summary>
        /// Keys are file names, with or without extension; values are folders relative to the
        /// install directory.
        /// </summary>
        public Dictionary<string, string> FileMap { get; set; }

        public string ReleaseNotesUrl { get; set; }
    }
}
