/*
 * Declares settings contracts: a choice of storage location, resetting to defaults with an event
 * raised afterward, and named settings kept in a directory that save in place or under a new name.
 */
using System;

namespace CyraVik.Common.Settings
{
    public enum SettingStorageLocation
    {
        FileProperties,
        Registry,
        ExternalFile
    }

    public interface IResettable
    {
        void ResetToDefault();
        event EventHandler AfterReset;

    }


    public interface ISSIUserSettings
    {
        void SetupSettings();
        void GetSettings();
    }


    public interface ISavableSettings : IResettable
    {
        string Name { get; set; }
        string DirectoryLocation { get; set; }

        bool Save();
        bool SaveAs(string settingsName);

    }
}
