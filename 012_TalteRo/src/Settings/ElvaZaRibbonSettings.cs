/*
 * Keeps one ribbon option in a per-user registry key. The constructor makes sure the path and the
 * key exist, with a default of false, and then loads the stored value into the property. Save
 * writes the current property value back to that key.
 */
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;

namespace TalteRo.Settings
{
    public class ElvaZaRibbonSettings
    {
        private string _regPath;

        [SettingStorage(SettingStorageLocation.Registry)]
        public bool AlwaysShowPWAToolsGroup { get; set; }

        public ElvaZaRibbonSettings()
        {
            _regPath = @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Project\Default Settings\Default Ribbon Settings";
            // Setup comes before the read, so the key exists when its value is loaded.
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();
        }

        private void SetupRegistryLevelSettings()
        {
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath, nameof(AlwaysShowPWAToolsGroup), false);
        }

        private void GetRegistryLevelSettings()
        {
            // false is passed as the value to use when none is found.
            AlwaysShowPWAToolsGroup = RegistryHelper.GetRegistryKeyValue(_regPath, nameof(AlwaysShowPWAToolsGroup), false);
        }

        public void Save()
        {
            RegistryHelper.SaveRegistryKeyValue(_regPath, nameof(AlwaysShowPWAToolsGroup), AlwaysShowPWAToolsGroup);
        }
    }
}
