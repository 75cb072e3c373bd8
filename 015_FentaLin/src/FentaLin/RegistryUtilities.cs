using System;
using Microsoft.Win32;

namespace FentaLin
{
    /// <summary>
    /// All methods work under HKEY_CURRENT_USER. Paths may be given with or without the
    /// "HKEY_CURRENT_USER\" prefix.
    /// </summary>
    public static class RegistryUtilities
    {
        /// <summary>
        /// Shared set of the registry paths used by the add-ins.
        /// </summary>
        public static CyraVikRegistryLocations RegistryLocations = new CyraVikRegistryLocations();

        /// <summary>
        /// Creates an empty registry path.
        /// </summary>
        /// <param name="RegistryPath">Regustry path to be created</param>
        public static void CreateRegistryPath(string RegistryPath)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }
        }

        /// <summary>
        /// Checks to see whether a given registry path exists on the registry.
        /// </summary>
        /// <param name="RegistryPath">Registry path to check for</param>
        /// <returns>True if the registry path exists, False if not.</returns>
        public static bool DoesRegistryPathExist(string RegistryPath)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Creates a registry key at the given registry path with a given name and setting if the path and key does not already exist.
        /// </summary>
        /// <param name="RegistryPath">Registry path used to save setting</param>
        /// <param name="KeyName">Name used to save setting under registry path</param>
        /// <param name="Setting">Setting to save</param>
        /// <returns></returns>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, bool Setting)
        {
            //Checks if the registry path exists. Creates the path if it does not.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            //Adds the HKEY_CURRENT_USER path if it isn't there already
            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            //Gets the current registry key value if one exists.
            string currentKeyValue = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist");

            //If there was no existing key, create one set to the provided setting
            if (currentKeyValue == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }
        public static void CreateRegistryKey(string RegistryPath, string KeyName, string Setting)
        {
            //Checks if the registry path exists. Creates the path if it does not.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            //Adds the HKEY_CURRENT_USER path if it isn't there already
            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            // Null or whitespace-only settings are stored as an empty string.
            if (string.IsNullOrWhiteSpace(Setting))
            {
                Setting = string.Empty;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }
        public static void CreateRegistryKey(string RegistryPath, string KeyName, int Setting)
        {
            //Checks if the registry path exists. Creates the path if it does not.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            //Adds the HKEY_CURRENT_USER path if it isn't there already
            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }
        public static void CreateRegistryKey(string RegistryPath, string KeyName, double Setting)
        {
            //Checks if the registry path exists. Creates the path if it does not.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            //Adds the HKEY_CURRENT_USER path if it isn't there already
            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }
        public static void CreateRegistryKey(string RegistryPath, string KeyName, DateTime Setting)
        {
            //Checks if the registry path exists. Creates the path if it does not.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            //Adds the HKEY_CURRENT_USER path if it isn't there already
            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, Setting);
            }
        }

        /// <summary>
        /// Gets a registry key value given the path and key.
        /// </summary>
        /// <param name="RegistryPath">The registry path containing the registry key to be obtained</param>
        /// <param name="KeyName">The registry key to obtain</param>
        /// <param name="DefaultValue">Default value to pass to the registry if the key doesn't exist</param>
        /// <returns>A string of the registry setting</returns>
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, bool DefaultValue)
        {
            return Registry.GetValue(WithCurrentUserRoot(RegistryPath), KeyName, DefaultValue)?.ToString();
        }
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, string DefaultValue)
        {
            return Registry.GetValue(WithCurrentUserRoot(RegistryPath), KeyName, DefaultValue)?.ToString();
        }
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, int DefaultValue)
        {
            return Registry.GetValue(WithCurrentUserRoot(RegistryPath), KeyName, DefaultValue)?.ToString();
        }
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, double DefaultValue)
        {
            return Registry.GetValue(WithCurrentUserRoot(RegistryPath), KeyName, DefaultValue)?.ToString();
        }
        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, DateTime DefaultValue)
        {
            return Registry.GetValue(WithCurrentUserRoot(RegistryPath), KeyName, DefaultValue)?.ToString();
        }

        /// <summary>
        /// Creates a registry key based on the version, reg path and key name provided
        /// </summary>
        /// <param name="RegistryPath">The registry path containing the registry key to be saved</param>
        /// <param name="KeyName">The name of the key to be created under the registry path</param>
        /// <param name="Setting">The value to be given to the registry key under the registry path</param>
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, string Setting)
        {
            Registry.SetValue(WithCurrentUserRoot(RegistryPath), KeyName, Setting);
        }
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, int Setting)
        {
            Registry.SetValue(WithCurrentUserRoot(RegistryPath), KeyName, Setting);
        }
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, double Setting)
        {
            Registry.SetValue(WithCurrentUserRoot(RegistryPath), KeyName, Setting);
        }
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, bool Setting)
        {
            Registry.SetValue(WithCurrentUserRoot(RegistryPath), KeyName, Setting);
        }
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, DateTime Setting)
        {
            // Dates are stored as text in month-day-year form, such as "03-07-2024", rather than
            // in the culture's default format.
            Registry.SetValue(WithCurrentUserRoot(RegistryPath), KeyName, Setting.ToString("MM-dd-yyyy"));
        }

        private static string WithCurrentUserRoot(string RegistryPath)
        {
            return RegistryPath.Contains("HKEY_CURRENT_USER\\") ? RegistryPath : "HKEY_CURRENT_USER\\" + RegistryPath;
        }
    }
}
