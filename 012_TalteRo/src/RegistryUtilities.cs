/*
 * Wraps Microsoft.Win32.Registry for the current-user hive. It creates subkeys, creates a value
 * only when it is missing, and offers typed read and write overloads for bool, string, int, double
 * and DateTime, plus a set of fixed full paths. Subkey work goes through Registry.CurrentUser with
 * the hive prefix stripped. Value reads and writes go through the static Registry.GetValue and
 * SetValue, which need the full name. Each CreateRegistryKey overload creates the subkey, probes
 * the value through the string reader with a sentinel default, and writes the default only when
 * the sentinel comes back.
 */
using System;
using System.Windows;
using System.Security.Cryptography;
using System.Globalization;
using Microsoft.Win32;

namespace TalteRo
{
    public static class RegistryUtilities
    {
        /// <summary>
        /// One shared instance of the path constants, so callers need not construct another.
        /// </summary>
        public static CyraVikRegistryLocations RegistryLocations = new CyraVikRegistryLocations();

        public static void CreateRegistryPath(string RegistryPath)
        {
            // The prefix is stripped because Registry.CurrentUser opens subkeys by paths relative
            // to that hive; a path without the prefix passes through unchanged.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }
        }

        public static bool DoesRegistryPathExist(string RegistryPath)
        {
            // Only the subkey is checked here; none of its values are looked at.
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                return false;
            }

            return true;
        }

        public static void CreateRegistryKey(string RegistryPath, string KeyName, bool Setting)
        {
            // Unlike the other overloads, every exception here is caught and ignored, so the call
            // returns normally even when nothing was written.
            try
            {
                if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
                {
                    Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
                }

                // Registry.GetValue and SetValue need a key name that starts with the hive, so a
                // relative path gets the prefix added.
                if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
                {
                    RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
                }

                // The subkey was created above, so a missing value yields the sentinel rather than
                // null. Without that step GetValue would return null, the string reader would turn
                // it into an empty string, and the default would never be written. An existing
                // value, even an empty one, is kept.
                if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
                {
                    // A bool is stored as the text "True" or "False", which the bool reader parses
                    // back.
                    Registry.SetValue(RegistryPath, KeyName, Setting);
                }
            }
            catch (Exception)
            {
                
            }
            
        }

        public static void CreateRegistryKey(string RegistryPath, string KeyName, string DefaultSetting)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            // Null or whitespace defaults become an empty string, so SetValue is never handed
            // null.
            if (string.IsNullOrWhiteSpace(DefaultSetting))
            {
                DefaultSetting = string.Empty;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, DefaultSetting);
            }
        }

        public static void CreateRegistryKey(string RegistryPath, string KeyName, int DefaultSetting)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                // An int is stored as a DWORD, which the int reader can unbox directly.
                Registry.SetValue(RegistryPath, KeyName, DefaultSetting);
            }
        }

        public static void CreateRegistryKey(string RegistryPath, string KeyName, double DefaultSetting)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                Registry.SetValue(RegistryPath, KeyName, DefaultSetting);
            }
        }

        public static void CreateRegistryKey(string RegistryPath, string KeyName, DateTime DefaultSetting)
        {
            if (Registry.CurrentUser.OpenSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", "")) == null)
            {
                Registry.CurrentUser.CreateSubKey(RegistryPath.Replace("HKEY_CURRENT_USER\\", ""));
            }

            if (!RegistryPath.Contains("HKEY_CURRENT_USER\\"))
            {
                RegistryPath = "HKEY_CURRENT_USER\\" + RegistryPath;
            }

            if (GetRegistryKeyValue(RegistryPath, KeyName, "does not exist") == "does not exist")
            {
                // Only this write is guarded: a failure returns without writing, while the steps
                // above can still throw.
                try
                {
                    // With no value kind given, the DateTime is written as its ToString text in
                    // the current culture, not in the "MM-dd-yyyy" form used by
                    // SaveRegistryKeyValue.
                    Registry.SetValue(RegistryPath, KeyName, DefaultSetting);
                }
                catch (Exception)
                {
                    return;
                }
            }
        }

        //Get Registry KeyValue
        public static bool GetRegistryKeyValue(string RegistryPath, string KeyName, bool DefaultValue)
        {
            // The subkey must exist, because GetValue returns null for a missing subkey and
            // ToString would then throw; a missing value name yields the default. Text other than
            // True or False, case ignored, throws FormatException.
            return bool.Parse(Registry.GetValue(RegistryPath, KeyName, DefaultValue).ToString());
        }

        public static string GetRegistryKeyValue(string RegistryPath, string KeyName, string DefaultValue)
        {
            try
            {
                // Null from a missing subkey and any exception both come back as an empty string,
                // so callers cannot tell them apart from a stored empty value.
                return Registry.GetValue(RegistryPath, KeyName, DefaultValue)?.ToString() ?? string.Empty;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        public static int GetRegistryKeyValue(string RegistryPath, string KeyName, int DefaultValue)
        {
            // The stored value must be a DWORD. A string value makes the unboxing cast throw
            // InvalidCastException, and the null from a missing subkey throws as well.
            return (int)Registry.GetValue(RegistryPath, KeyName, DefaultValue);
        }

        /// <summary>
        /// double.Parse uses the current culture, so the text reads back correctly when it is
        /// written and read under the same number format.
        /// </summary>
        public static double GetRegistryKeyValue(string RegistryPath, string KeyName, double DefaultValue)
        {
            // A double passed to SetValue is stored as a string, so the value is read back by
            // parsing that text.
            return double.Parse(Registry.GetValue(RegistryPath, KeyName, DefaultValue).ToString());
        }

        public static DateTime GetRegistryKeyValue(string RegistryPath, string KeyName, DateTime DefaultValue)
        {
            // The saved format is "MM-dd-yyyy", which is parsed exactly; other text falls back to
            // parsing with the current culture.
            string text = Registry.GetValue(RegistryPath, KeyName, DefaultValue).ToString();
            DateTime result;
            // Text saved by SaveRegistryKeyValue matches here and parses to midnight of that day.
            if (DateTime.TryParseExact(text, "MM-dd-yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out result))
            {
                return result;
            }
            // This covers values written by CreateRegistryKey and the DateTime default itself,
            // both in current-culture form; text that cannot be parsed throws FormatException.
            return DateTime.Parse(text);
        }

        //Save Registry KeyValue
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, string Setting)
        {
            // Registry.SetValue creates the key when it is missing, but RegistryPath must start
            // with a valid hive name or the call throws ArgumentException.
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

        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, DateTime Setting)
        {
            // The fixed form drops the time of day, and hyphens in a custom format are literal, so
            // the separator does not change with culture.
            Registry.SetValue(RegistryPath, KeyName, Setting.ToString("MM-dd-yyyy"));
        }
    }


    /// <summary>
    /// Fixed full registry paths, each starting with the HKEY_CURRENT_USER hive name, so they can
    /// go straight to the value readers and writers; the subkey helpers strip that prefix again
    /// when they open or create keys.
    /// </summary>
    public class CyraVikRegistryLocations
    {
        public string CyraVikForMSPBasePath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Project";
            }
        }

        public string CyraVikForMSPDependencyTracerSettingsPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Project\Default Settings\Default Dependency Tracer Settings";
            }
        }
        
        public string CyraVikForMSPUpdaterSettingsPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Project\Default Settings\Default Update Settings";
            }
        }

        public string MelreNiaProBasePath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional";
            }
        }

        public string OldCyraVikForMSPBasePath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\BRASATEC_Tools";
            }
        }

        public string OldCyraVikForMSPStartupSettingsPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\BRASATEC_Tools\Startup";
            }
        }

        public string CyraVikForMSP32ManifestPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\Microsoft\Office\MS Project\AddIns\ElvaZa";
            }
        }

        public string MelreNiaPro32ManifestPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\AddIns\MileVo";
            }
        }

        public string CyraVikForMSP64ManifestPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\MS Project\Addins\ElvaZa";
            }
        }

        public string MelreNiaPro64ManifestPath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\PowerPoint\Addins\MileVo";
            }
        }

        public string CyraVikBasePath
        {
            get
            {
                return @"HKEY_CURRENT_USER\Software\BRASATEC Tools";
            }
        }
    }
}
