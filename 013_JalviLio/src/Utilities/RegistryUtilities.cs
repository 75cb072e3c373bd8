/*
 * Wraps the Windows registry for the add-in's settings: creating keys, writing default values only
 * when none exists, and reading or overwriting values. CreateRegistryPath takes a path relative to
 * HKEY_CURRENT_USER. The Get and Save methods go through Registry.GetValue and SetValue, which
 * need a full path that starts with a root name such as HKEY_CURRENT_USER.
 * CyraVikForMSERegistryLocations supplies such full paths.
 */
using Microsoft.Win32;

namespace JalviLio.Utilities
{
    public static class RegistryUtilities
    {
        /// <summary>
        /// A single shared instance of the full settings paths, created when the class is first
        /// used.
        /// </summary>
        public static CyraVikForMSERegistryLocations RegistryPaths = new CyraVikForMSERegistryLocations();

        /// <summary>
        /// An existing key is left as it is, so repeated calls are harmless; CreateSubKey also
        /// creates any missing parent keys along the path.
        /// </summary>
        public static void CreateRegistryPath(string Path)
        {
            //Create Key if it doesn't exist
            if (Registry.CurrentUser.OpenSubKey(Path) == null)
            {
                Registry.CurrentUser.CreateSubKey(Path);
            }
        }

        /// <summary>
        /// Writes a default only when the value is absent, so an existing setting is kept. Absence
        /// is found by reading with a sentinel default, and both null and the sentinel text count
        /// as absent.
        /// </summary>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, bool Setting)
        {
            //Create Key if it doesn't exist
            if (Registry.CurrentUser.OpenSubKey(RegistryPath) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath);
                
            }

            //Populate Registry Key if it doesn't exist
            string KeyExists = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist");
            if (KeyExists == null || KeyExists == "does not exist")
            {
                //KEY DOES NOT EXIST
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }

        /// <summary>
        /// Same pattern for string defaults; the old-version migration uses this overload.
        /// </summary>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, string Setting)
        {
            //Create Key if it doesn't exist
            if (Registry.CurrentUser.OpenSubKey(RegistryPath) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath);

            }

            //Populate Registry Key if it doesn't exist
            string KeyExists = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist");
            if (KeyExists == null || KeyExists == "does not exist")
            {
                //KEY DOES NOT EXIST
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }

        /// <summary>
        /// An int is stored as a DWORD value.
        /// </summary>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, int Setting)
        {
            //Create Key if it doesn't exist
            if (Registry.CurrentUser.OpenSubKey(RegistryPath) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath);

            }

            //Populate Registry Key if it doesn't exist
            string KeyExists = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist");
            if (KeyExists == null || KeyExists == "does not exist")
            {
                //KEY DOES NOT EXIST
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }

        /// <summary>
        /// A double is stored as its ToString text in a string value, which follows the current
        /// culture.
        /// </summary>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, double Setting)
        {
            //Create Key if it doesn't exist
            if (Registry.CurrentUser.OpenSubKey(RegistryPath) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath);

            }

            //Populate Registry Key if it doesn't exist
            string KeyExists = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist");
            if (KeyExists == null || KeyExists == "does not exist")
            {
                //KEY DOES NOT EXIST
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }

        /// <summary>
        /// Returns null when the key is missing; a missing value yields DefaultValue as text.
        /// </summary>
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, bool DefaultValue)
        {
            string KeyValue;
            KeyValue = Registry.GetValue(RegistryPath, KeyName, DefaultValue)?.ToString();
            return KeyValue;
        }

        /// <summary>
        /// Each Get overload returns text whatever the stored kind is, so a DWORD 5 comes back as
        /// "5".
        /// </summary>
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, string DefaultValue)
        {
            string KeyValue;
            KeyValue = Registry.GetValue(RegistryPath, KeyName, DefaultValue)?.ToString();
            return KeyValue;
        }

        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, int DefaultValue)
        {
            string KeyValue;
            KeyValue = Registry.GetValue(RegistryPath, KeyName, DefaultValue)?.ToString();
            return KeyValue;
        }

        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, double DefaultValue)
        {
            string KeyValue;
            KeyValue = Registry.GetValue(RegistryPath, KeyName, DefaultValue)?.ToString();
            return KeyValue;
        }

        /// <summary>
        /// Overwrites without checking, unlike CreateRegistryKey; SetValue creates the key if it is
        /// missing.
        /// </summary>
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, string Setting)
        {
            Registry.SetValue(RegistryPath, KeyName, Setting);
        }

        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, int Setting)
        {
            Registry.SetValue(RegistryPath, KeyName, Setting);
        }

        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, double Setting)
        {
            Registry.SetValue(RegistryPath, KeyName, Setting);
        }

        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, bool Setting)
        {
            Registry.SetValue(RegistryPath, KeyName, Setting);
        }
    }

    /// <summary>
    /// Full registry paths with the root included, for use with the Get and Save methods;
    /// ProjectLookupTools is the child key where the migration writes one subkey per project.
    /// </summary>
    public class CyraVikForMSERegistryLocations
    {
        private string _basePath;
        public string BasePath { get { return _basePath; } }

        private string _projectLookupTools;
        public string ProjectLookupTools { get { return _projectLookupTools; } }
        
        public CyraVikForMSERegistryLocations()
        {
            _basePath = @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Excel\Default Settings";
            _projectLookupTools = _basePath + @"\Project Lookup Tools Settings";
        }
    }
}
