using Newtonsoft.Json;
using CyraVik.Common.FileServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;

namespace CyraVik.Common.Settings
{
    /// <summary>
    /// Provides common helper methods for working with SSI application settings stored in JSON files.
    /// Handles directory creation, user input for setting names, file discovery, loading, importing,
    /// and type conversion for settings values.
    /// </summary>
    public static class SSISettingsHelper
    {
        /// <summary>
        /// Ensures that the specified directory for settings files exists, creating it if necessary.
        /// </summary>
        /// <param name="dirPath">The directory path to check or create.</param>
        private static void CreateSettingsDirectory(string dirPath)
        {
            // Directory.CreateDirectory is itself a no-op on an existing directory, so this check
            // only skips the call; it does not guard against a race.
            if (!Directory.Exists(dirPath))
            {
                Directory.CreateDirectory(dirPath);
            }
        }

        /// <summary>
        /// Prompts the user to enter a name for their settings via the Windows UI,
        /// validating that the result contains no illegal filename characters.
        /// </summary>
        /// <param name="defaultFileName">Pre-filled default name shown in the input box.</param>
        /// <returns>The validated settings name entered by the user.</returns>
        public static string GetNewSettingsNameInput( string defaultFileName = "" )
        { 
            string newSettingsName;
            // Reset at the top of each pass so that a name rejected earlier does not keep the loop
            // running after a valid entry.
            bool inputOK = true;
            do
            {
                inputOK = true;
                newSettingsName = Microsoft.VisualBasic.Interaction.InputBox("Please enter a name for your settings. To overwrite existing settings, use the same name.", "Save Settings", defaultFileName);
                // An empty or whitespace result, which InputBox also returns on Cancel, is
                // accepted and returned as-is, so callers must treat it as "no name".
                if( !string.IsNullOrWhiteSpace( newSettingsName ) )
                {
                    // Checks against file-name characters, not path characters, so a separator
                    // such as '\' is rejected as well.
                    char[] invalidChars = System.IO.Path.GetInvalidFileNameChars();
                    if (newSettingsName.IndexOfAny(invalidChars) >= 0)
                    {
                        System.Windows.Forms.MessageBox.Show("The file name provided contains illegal characters. Please try again");
                        inputOK = false;
                    }
                }
            } while (!inputOK);
            // Either blank or free of invalid file-name characters; the loop never exits with an
            // illegal name.
            return newSettingsName;
        }

        /// <summary>
        /// Returns a list of all file paths found in the specified settings directory.
        /// Creates the directory if it does not yet exist.
        /// </summary>
        /// <param name="dirPath">The directory path to search for settings files.</param>
        /// <returns>A list of file paths; empty if the directory cannot be accessed, null if the path is not safe.</returns>
        public static List<string> GetSettingFiles(string dirPath)
        {
            // Null here means "refused path", distinct from the empty list returned when listing
            // fails, so callers can tell the two apart.
            if (!FileHelper.IsPathSafe(dirPath))
            {
                return null;
            }
            // Runs before the listing so a first run yields an empty list rather than a
            // DirectoryNotFoundException.
            CreateSettingsDirectory(dirPath);
            List<string> settingFiles = new List<string>();
            try
            {
                // Returns every file in the folder, not only .json ones, and does not search
                // subfolders.
                settingFiles = Directory.GetFiles(dirPath).ToList();
            } catch (Exception) { }
            return settingFiles;
        }

        /// <summary>
        /// Deserializes a settings JSON file into an object of the specified type.
        /// </summary>
        /// <typeparam name="T">The type to deserialize the file contents into.</typeparam>
        /// <param name="filePath">The full path to the settings JSON file.</param>
        /// <returns>The deserialized settings object, or <c>default(T)</c> if the file does not exist.</returns>
        public static T GetSettings<T>( string filePath )
        {
            // A refused path gives the same default(T) as a missing file, so callers cannot tell
            // the two cases apart.
            if (!FileHelper.IsPathSafe(filePath))
            {
                return default(T);
            }
            if ( File.Exists(filePath) )
            {
                // Read or parse errors are not caught here and reach the caller; an empty or
                // "null" file also deserializes to default(T).
                return JsonConvert.DeserializeObject<T>( File.ReadAllText( filePath ) );
            }
            return default(T);
        }

        /// <summary>
        /// Prompts the user to browse for a settings JSON file and imports it into the settings directory.
        /// Validates the selected file as parseable JSON of the expected type before copying it.
        /// </summary>
        /// <typeparam name="T">The expected settings type - used to validate the imported JSON.</typeparam>
        /// <param name="dirPath">The destination settings directory where the file will be copied.</param>
        /// <returns>A tuple where <c>Item1</c> indicates success and <c>Item2</c> is the destination file path,
        /// or an empty string if the import failed or was cancelled.</returns>
        public static Tuple<bool, string> ImportSettings<T>(string dirPath)
        {
            // An empty or whitespace result is treated as the user cancelling the browse.
            string newSettingPath = FileHelper.BrowseForJSONFile("Please browse for a settings JSON file.");
            if ( ! string.IsNullOrWhiteSpace(newSettingPath) )
            {
                try
                {
                    // Verify the file contents are compatable with what is needed
                    string importData = File.ReadAllText(newSettingPath);
                    // The result is discarded; this call only makes the import fail when the JSON
                    // cannot be read as T. JSON that merely lacks T's members still passes.
                    JsonConvert.DeserializeObject<T>(importData);
                    string newName = FileHelper.GetFileNameWithoutFilePath(newSettingPath);
                    string newDestPath;
                    // Validates the destination inside dirPath before anything is written, so a
                    // refused name copies nothing.
                    if (!FileHelper.GetSafePath(dirPath, newName, out newDestPath))
                    {
                        return new Tuple<bool, string>(false, string.Empty);
                    }
                    // If passed the deserialize of the proper type, then save to the proper path
                    File.Copy( newSettingPath, newDestPath, true );
                    return new Tuple<bool, string>(true, newDestPath);
                } catch (Exception) {
                    // Read, parse, path and copy failures all collapse to the same (false, "")
                    // result as a cancel.
                    return new Tuple<bool, string>(false, string.Empty);
                }
            }
            return new Tuple<bool, string>(false, string.Empty);
        }

        /// <summary>
        /// Converts a string value to the specified target type, handling nullable types,
        /// enums, and types that provide their own string conversion.
        /// Returns the default value for that type if the string is null or whitespace.
        /// </summary>
        /// <param name="value">The string value to convert.</param>
        /// <param name="targetType">The target type to convert to.</param>
        /// <returns>The converted object, or the default for the type if conversion is not possible.</returns>
        public static object ConvertFromString(string value, Type targetType)
        {
            if (string.IsNullOrWhiteSpace(value))
            {
                // A non-nullable value type cannot be null, so it gets its zero value; reference
                // and Nullable<T> types get null.
                return targetType.IsValueType && Nullable.GetUnderlyingType(targetType) == null
                    ? Activator.CreateInstance(targetType) // e.g. 0 for int, false for bool
                    : null;
            }

            // Strips Nullable so that "5" converts for int? exactly as it does for int.
            Type actualType = Nullable.GetUnderlyingType(targetType) ?? targetType;

            // Handle enums
            if (actualType.IsEnum)
                return Enum.Parse(actualType, value, ignoreCase: true);

            // Handle types that implement their own string conversion
            if (actualType == typeof(Guid))
                return Guid.Parse(value);

            // Parsing uses the invariant culture, so "1.5" is read with '.' as the decimal point
            // regardless of the user's locale.
            TypeConverter converter = TypeDescriptor.GetConverter(actualType);
            if (converter.CanConvertFrom(typeof(string)))
                return converter.ConvertFromString(null, CultureInfo.InvariantCulture, value);

            // Last resort: try IConvertible (covers most primitives, DateTime, etc.)
            return Convert.ChangeType(value, actualType, CultureInfo.InvariantCulture);
        }
    }
}
