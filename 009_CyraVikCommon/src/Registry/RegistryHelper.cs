using Microsoft.Win32;
using Newtonsoft.Json;
using CyraVik.Common.Files;
using System;
using System.Globalization;

namespace CyraVik.Common.Registry
{
    using Registry = Microsoft.Win32.Registry;

    /// <summary>
    /// Provides generic helper methods for reading and writing values in the Windows Registry
    /// under the current user hive, with support for complex object serialization.
    /// </summary>
    public static class RegistryHelper
    {
        /// <summary>
        /// Creates or opens a registry key at the specified path under the current user hive.
        /// Strips the root hive prefix from the path if present before processing.
        /// </summary>
        /// <param name="RegistryPath">The registry path to create or open.</param>
        /// <returns>A <see cref="RegistryKey"/> for the specified path, or null if the path is empty.</returns>
        public static RegistryKey CreateRegistryPath(string RegistryPath)
        {
            if (!string.IsNullOrWhiteSpace(RegistryPath))
            {
                // Replace removes the prefix anywhere in the path, not just at the start, and is
                // case-sensitive, so a lowercase prefix is left in place.
                RegistryPath = RegistryPath.Replace("HKEY_CURRENT_USER\\", "");
                // The caller owns the returned key and must dispose it.
                RegistryKey key = Registry.CurrentUser.OpenSubKey(RegistryPath, true);
                if (key == null)
                {
                    return Registry.CurrentUser.CreateSubKey(RegistryPath, true);
                }
                else
                {
                    return key;
                }
            }
            return null;
        }

        /// <summary>
        /// Opens a registry key under the current user hive, stripping the root hive prefix if present.
        /// </summary>
        /// <param name="registryPath">The registry path to open.</param>
        /// <returns>The opened <see cref="RegistryKey"/>, or null if the path does not exist or is empty.</returns>
        public static RegistryKey GetCurrentUserRegistryKey(string registryPath)
        {
            if (!string.IsNullOrWhiteSpace(registryPath))
            {
                registryPath = registryPath.Replace("HKEY_CURRENT_USER\\", "");
                // Opens writable, so the caller can both read and write; it returns null rather
                // than creating the key when the path is missing.
                return Registry.CurrentUser.OpenSubKey(registryPath, true);
            }
            return null;
        }

        /// <summary>
        /// Opens a registry key by resolving the correct registry hive from the path prefix.
        /// Supports HKEY_LOCAL_MACHINE, HKEY_CLASSES_ROOT, HKEY_CURRENT_CONFIG, HKEY_USERS,
        /// and HKEY_CURRENT_USER (the default when no recognized prefix is found).
        /// </summary>
        /// <param name="registryPath">The full registry path including its root hive prefix.</param>
        /// <returns>The opened <see cref="RegistryKey"/>, or null if the path is invalid or inaccessible.</returns>
        public static RegistryKey GetRegistryKey(string registryPath)
        {
            if (string.IsNullOrWhiteSpace(registryPath))
            {
                return null;
            }

            RegistryKey key = null;
            try
            {
                // Only the current-user hive is opened writable; keys under the other hives are
                // returned read-only.
                if (registryPath.StartsWith("HKEY_LOCAL_MACHINE\\", StringComparison.OrdinalIgnoreCase))
                {
                    registryPath = registryPath.Replace("HKEY_LOCAL_MACHINE\\", "");
                    key = Registry.LocalMachine.OpenSubKey(registryPath, writable: false);
                }
                else if (registryPath.StartsWith("HKEY_CLASSES_ROOT\\", StringComparison.OrdinalIgnoreCase))
                {
                    registryPath = registryPath.Replace("HKEY_CLASSES_ROOT\\", "");
                    key = Registry.ClassesRoot.OpenSubKey(registryPath, writable: false);
                }
                else if (registryPath.StartsWith("HKEY_CURRENT_CONFIG\\", StringComparison.OrdinalIgnoreCase))
                {
                    registryPath = registryPath.Replace("HKEY_CURRENT_CONFIG\\", "");
                    key = Registry.CurrentConfig.OpenSubKey(registryPath, writable: false);
                }
                else if (registryPath.StartsWith("HKEY_USERS\\", StringComparison.OrdinalIgnoreCase))
                {
                    registryPath = registryPath.Replace("HKEY_USERS\\", "");
                    key = Registry.Users.OpenSubKey(registryPath, writable: false);
                }
                else
                {
                    // default to local user hive
                    registryPath = registryPath.Replace("HKEY_CURRENT_USER\\", "");
                    // Paths with no recognised prefix, or with an explicit HKEY_CURRENT_USER
                    // prefix, both end up here.
                    key = Registry.CurrentUser.OpenSubKey(registryPath, writable: true);
                }
            }
            catch (Exception)
            {
                // Security or argument errors surface as a null key, just like a missing path.
                key = null;
            }

            return key;
        }

        /// <summary>
        /// Creates a registry key and sets its initial value only if the path and key do not already exist.
        /// The value is serialized to JSON if it is a complex object.
        /// </summary>
        /// <param name="RegistryPath">The registry path.</param>
        /// <param name="KeyName">The name of the registry value to create.</param>
        /// <param name="Setting">The initial value to store.</param>
        public static void CreateRegistryKey(string RegistryPath, string KeyName, object Setting)
        {
            if (string.IsNullOrWhiteSpace(RegistryPath))
            {
                return;
            }

            using (RegistryKey pathKey = CreateRegistryPath(RegistryPath))
            {
                if (pathKey == null) return;

                // Check if KeyName exists
                string existingKeyName = GetRegistryKeyValue(RegistryPath, KeyName, "does not exist").ToString();
                // Existing values are never overwritten, so setup can run repeatedly without
                // clobbering user data.
                if( existingKeyName == "does not exist" )
                {
                    object RegistryKeyData = ConvertValueForSet(Setting);
                    // pathKey.Name carries the full "HKEY_CURRENT_USER\..." form that
                    // Registry.SetValue requires.
                    Registry.SetValue(pathKey.Name, KeyName, RegistryKeyData);
                }
            }
        }

        /// <summary>
        /// Deletes a named value from the specified registry path.
        /// </summary>
        /// <param name="RegistryPath">The registry path containing the value to delete.</param>
        /// <param name="KeyName">The name of the registry value to delete.</param>
        public static void DeleteRegistryKey(string RegistryPath, string KeyName)
        {
            if (!string.IsNullOrWhiteSpace(RegistryPath))
            {
                using (RegistryKey key = GetCurrentUserRegistryKey(RegistryPath))
                {
                    if(key == null) { return; }
                    // throwOnMissingValue is false, so deleting an absent value does nothing.
                    key.DeleteValue(KeyName, false);
                }
            }
        }

        /// <summary>
        /// Reads a registry value and converts it to the specified type.
        /// Returns the default value if the path or key does not exist.
        /// </summary>
        /// <typeparam name="T">The expected return type.</typeparam>
        /// <param name="RegistryPath">The registry path to read from.</param>
        /// <param name="KeyName">The name of the registry value to read.</param>
        /// <param name="DefaultValue">The value to return if the key cannot be read.</param>
        /// <returns>The registry value converted to type <typeparamref name="T"/>.</returns>
        public static T GetRegistryKeyValue<T>( string RegistryPath, string KeyName, T DefaultValue )
        {
            // The cast throws if a conversion fails and defaultValue is not itself a T.
            return (T)GetRegistryKeyValue(RegistryPath, KeyName, DefaultValue, typeof(T));
        }

        /// <summary>
        /// Reads a registry value and converts it to the given target type.
        /// Returns the default value if the path or key does not exist.
        /// </summary>
        /// <param name="RegistryPath">The registry path to read from.</param>
        /// <param name="KeyName">The name of the registry value to read.</param>
        /// <param name="DefaultValue">The value to return if the key cannot be read.</param>
        /// <param name="targetType">The type to convert the registry value to.</param>
        /// <returns>The registry value converted to <paramref name="targetType"/>.</returns>
        public static object GetRegistryKeyValue( string RegistryPath, string KeyName, object DefaultValue, Type targetType )
        {
            if (string.IsNullOrWhiteSpace(RegistryPath))
            {
                return DefaultValue;
            }

            string val;
            using (RegistryKey key = GetCurrentUserRegistryKey(RegistryPath))
            {
                // Every stored value is flattened to text first, so a DWORD 1 becomes "1" before
                // it is converted back.
                val = key != null ? key.GetValue(KeyName, DefaultValue)?.ToString() : DefaultValue?.ToString();
            }
            return ConvertRegistryValueForGet(val, KeyName, DefaultValue, targetType);
        }

        /// <summary>
        /// Saves a value to a named registry key. If the path does not exist, it will be created.
        /// </summary>
        /// <param name="RegistryPath">The registry path to save to.</param>
        /// <param name="KeyName">The name of the registry value to save.</param>
        /// <param name="Setting">The value to save. Complex objects are serialized to JSON before writing.</param>
        public static void SaveRegistryKeyValue(string RegistryPath, string KeyName, object Setting)
        {
            if (string.IsNullOrWhiteSpace(RegistryPath))
            {
                return;
            }

            using (RegistryKey key = GetCurrentUserRegistryKey(RegistryPath))
            {
                if (key != null)
                {
                    object RegistryKeyData = ConvertValueForSet(Setting);
                    // Writes through the static API by full key name; a value already stored under
                    // this name is replaced.
                    Registry.SetValue(key.Name, KeyName, RegistryKeyData);
                }
                else
                {
                    // Reached only when the path is missing. Because CreateRegistryKey skips
                    // existing values, this branch never overwrites anything.
                    CreateRegistryKey(RegistryPath, KeyName, Setting);
                }
            }
        }

        /// <summary>
        /// Converts a raw registry string value to the specified .NET type.
        /// Deserializes JSON only when the target type is not a simple type.
        /// </summary>
        private static object ConvertRegistryValueForGet(string val, string keyName, object defaultValue, Type targetType)
        {
            try
            {
                // Each TryParse runs only for a matching type; a failed parse falls through to the
                // JSON deserialize at the end.
                if (targetType == typeof(string)) return val;
                if (targetType == typeof(bool) && bool.TryParse(val, out bool b)) return b;
                if (targetType == typeof(byte) && byte.TryParse(val, out byte bt)) return bt;
                if (targetType == typeof(sbyte) && sbyte.TryParse(val, out sbyte sb)) return sb;
                if (targetType == typeof(short) && short.TryParse(val, out short sh)) return sh;
                if (targetType == typeof(ushort) && ushort.TryParse(val, out ushort us)) return us;
                if (targetType == typeof(int) && int.TryParse(val, out int i)) return i;
                if (targetType == typeof(uint) && uint.TryParse(val, out uint ui)) return ui;
                if (targetType == typeof(long) && long.TryParse(val, out long l)) return l;
                if (targetType == typeof(ulong) && ulong.TryParse(val, out ulong ul)) return ul;
                if (targetType == typeof(float) && float.TryParse(val, out float f)) return f;
                if (targetType == typeof(double) && double.TryParse(val, out double d)) return d;
                if (targetType == typeof(decimal) && decimal.TryParse(val, out decimal dc)) return dc;
                if (targetType == typeof(char) && char.TryParse(val, out char c)) return c;
                if (targetType == typeof(IntPtr) && long.TryParse(val, out long ip)) return new IntPtr(ip);
                if (targetType == typeof(UIntPtr) && ulong.TryParse(val, out ulong uip)) return new UIntPtr(uip);
                if (targetType == typeof(DateTimeOffset) && DateTimeOffset.TryParse(val, out DateTimeOffset dto)) return dto;
                if (targetType == typeof(TimeSpan) && TimeSpan.TryParse(val, out TimeSpan ts)) return ts;
                if ( targetType == typeof(Guid) && Guid.TryParse(val, out Guid guid) ) return guid;

                if (targetType == typeof(DateTime))
                {
                    DateTime dt;
                    // BuildDate alone is stored as "MM-dd-yyyy"; for example, "03-15-2024" parses
                    // to 15 March 2024, local time.
                    if (keyName == AldeTixRegistryValue.BuildDate.ToString())
                    {
                        if (!DateTime.TryParseExact(
                            val,
                            "MM-dd-yyyy",
                            CultureInfo.CurrentCulture,
                            DateTimeStyles.AssumeLocal,
                            out dt))
                            return defaultValue;

                        return dt;
                    }

                    // Other dates parse with the current culture, so the same text can read
                    // differently on machines with different locales.
                    if (!DateTime.TryParse(val, out dt))
                        return defaultValue;

                    return dt;
                }

                if (targetType.IsEnum)
                {
                    // Numeric text such as "2" maps straight to the enum member. Any other text is
                    // parsed by member name and is case-sensitive.
                    return int.TryParse(val, out int intValue) ? Enum.ToObject(targetType, intValue) : Enum.Parse(targetType, val);
                }
                
                // Complex object/struct/json/custom types
                return JsonConvert.DeserializeObject(val, targetType);
            }
            catch { }
            // Covers both a failed parse and an exception thrown from any branch above.
            return defaultValue;
        }

        /// <summary>
        /// Determines whether the given type requires JSON serialization for registry storage.
        /// Primitives, enums, strings, decimals, and date/time types are stored as-is.
        /// </summary>
        public static bool IsComplexObject(this Type type)
        {
            // IsPrimitive already covers the integer types, bool, char, float, double and IntPtr,
            // so only the listed structs need an explicit check.
            return !type.IsPrimitive &&
                   !type.IsEnum &&
                   type != typeof(string) &&
                   type != typeof(decimal) &&
                   type != typeof(DateTime) &&
                   type != typeof(DateTimeOffset) &&
                   type != typeof(TimeSpan) &&
                   type != typeof(Guid);
        }

        /// <summary>
        /// Converts a .NET object to a registry-compatible value.
        /// Complex objects are serialized to JSON; enums are stored as their underlying integer.
        /// </summary>
        private static object ConvertValueForSet( object val )
        {
            // A null Setting throws a NullReferenceException here.
            Type valType = val.GetType();

            if ( IsComplexObject(valType) ) 
            { 
                return JsonConvert.SerializeObject(val); 
            }
            else if (valType.IsEnum)
            {
                object enumVal = Enum.Parse(valType, val.ToString());
                // Unboxing to int throws an InvalidCastException for an enum whose underlying type
                // is not int.
                return (int)enumVal;
            }
            return val;
        }
    }
}
