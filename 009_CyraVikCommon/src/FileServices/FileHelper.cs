using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CyraVik.Common.FileServices
{
    /// <summary>
    /// File dialogs and file-name helpers shared by the add-ins.
    /// </summary>
    public static class FileHelper
    {
        /// <summary>
        /// Shows an open-file dialog; returns the chosen path, or an empty string on cancel.
        /// </summary>
        public static string BrowseForFile(string title, string filter)
        {
            var files = BrowseForFiles(title, filter, false);
            return files.Length > 0 ? files[0] : string.Empty;
        }

        /// <summary>
        /// Shows an open-file dialog; returns the chosen paths, or none on cancel.
        /// </summary>
        public static string[] BrowseForFiles(string title, string filter, bool multiselect = true)
        {
            using (var dialog = new OpenFileDialog { Title = title, Filter = filter, Multiselect = multiselect, CheckFileExists = true })
            {
                return dialog.ShowDialog() == DialogResult.OK ? dialog.FileNames : new string[0];
            }
        }

        public static string BrowseForJSONFile(string title)
        {
            return BrowseForFile(title, "JSON files (*.json)|*.json");
        }

        /// <summary>
        /// Lets the user pick several files with the given extension, e.g. ".mpp".
        /// </summary>
        public static string[] BrowseForSpecificFiles(string extension, string title)
        {
            var pattern = "*." + extension.TrimStart('.');
            return BrowseForFiles(title, $"{pattern.Substring(2).ToUpperInvariant()} files ({pattern})|{pattern}");
        }

        /// <summary>
        /// The full path of the image whose name (without extension) is imageName, looked up in an
        /// "Images" folder beside this assembly; an empty string when there is none.
        /// </summary>
        public static string FindImageFile(string imageName)
        {
            var dir = Path.Combine(Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath), "Images");
            if (!Directory.Exists(dir)) return string.Empty;
            return Directory.GetFiles(dir).FirstOrDefault(f => string.Equals(Path.GetFileNameWithoutExtension(f), imageName, StringComparison.OrdinalIgnoreCase)) ?? string.Empty;
        }

        /// <summary>
        /// The file name without its folder and without the given extension ("json" and ".json"
        /// are the same); a name that does not end with the extension keeps it.
        /// </summary>
        public static string GetFileNameWithoutExtension(this string fileName, string extension)
        {
            return GetFilePathWithoutExtention(GetFileNameWithoutFilePath(fileName), extension);
        }

        public static string GetFileNameWithoutFilePath(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return filePath;
            return filePath.Substring(filePath.LastIndexOfAny(new[] { '\\', '/' }) + 1);
        }

        /// <summary>
        /// The path with the given extension taken off its end; other paths come back unchanged.
        /// </summary>
        public static string GetFilePathWithoutExtention(this string filePath, string extension)
        {
            if (string.IsNullOrEmpty(filePath) || string.IsNullOrEmpty(extension)) return filePath;
            var ext = extension.StartsWith(".") ? extension : "." + extension;
            return filePath.EndsWith(ext, StringComparison.OrdinalIgnoreCase) ? filePath.Substring(0, filePath.Length - ext.Length) : filePath;
        }

        /// <summary>
        /// Combines a base folder with a relative path. Returns false (and an empty path) when the
        /// relative path is blank, rooted, holds invalid characters or leads outside the base folder.
        /// </summary>
        public static bool GetSafePath(string baseDirectory, string relativePath, out string fullPath)
        {
            fullPath = string.Empty;
            if (!IsPathSafe(baseDirectory) || !IsPathSafe(relativePath) || Path.IsPathRooted(relativePath)) return false;
            try
            {
                var root = Path.GetFullPath(baseDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
                var combined = Path.GetFullPath(Path.Combine(root, relativePath));
                if (!combined.StartsWith(root, StringComparison.OrdinalIgnoreCase)) return false;
                fullPath = combined;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// True for a non-blank path with no invalid characters and no ".." parts.
        /// </summary>
        public static bool IsPathSafe(string path)
        {
            if (string.IsNullOrWhiteSpace(path) || path.IndexOfAny(Path.GetInvalidPathChars()) >= 0) return false;
            return !path.Split('\\', '/').Any(part => part.Trim() == "..");
        }
    }

    public interface IFileUnblocker
    {
        /// <summary>
        /// Removes the downloaded-from-the-internet mark of a file; throws when it cannot.
        /// </summary>
        void Unblock(string filePath);
    }

    public class FileUnblocker : IFileUnblocker
    {
        [DllImport("kernel32", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern bool DeleteFile(string name);

        public void Unblock(string filePath)
        {
            if (!DeleteFile(filePath + ":Zone.Identifier") && Marshal.GetLastWin32Error() != 2)
                throw new IOException("The file could not be unblocked: " + filePath);
        }
    }

    public interface IZipFileExtractor
    {
        /// <summary>
        /// Extracts every entry into the directory, overwriting files; false when any step fails.
        /// </summary>
        bool ExtractToDirectory(string zipFilePath, string destinationDirectory);
    }

    public class ZipFileExtractor : IZipFileExtractor
    {
        public bool ExtractToDirectory(string zipFilePath, string destinationDirectory)
        {
            try
            {
                var root = Path.GetFullPath(destinationDirectory).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                using (var archive = ZipFile.OpenRead(zipFilePath))
                {
                    foreach (var entry in archive.Entries)
                    {
                        var target = Path.GetFullPath(Path.Combine(root, entry.FullName));
                        if (!target.StartsWith(root, StringComparison.OrdinalIgnoreCase)) return false;
                        if (string.IsNullOrEmpty(entry.Name)) { Directory.CreateDirectory(target); continue; }
                        Directory.CreateDirectory(Path.GetDirectoryName(target));
                        entry.ExtractToFile(target, true);
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
