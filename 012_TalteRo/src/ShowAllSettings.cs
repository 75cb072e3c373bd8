/*
 * Keeps two yes/no options in the registry under a "Default Settings\Default Show All Settings"
 * subpath of the app's base registry path. The constructor first creates both values with a
 * default of true where they are missing, then loads them into properties. Only after that does it
 * subscribe to its own PropertyChanged, so loading writes nothing back and each later change is
 * saved at once. Dispose removes that subscription.
 */
using System;
using System.IO;
using TalteRo.Settings;
using CyraVik.Common;
using CyraVik.Common.Registry;

namespace TalteRo
{
    public class ShowAllSettings : BRASATECSettingsBase, IDisposable, IShowAllSettings
    {
        string _regPath;

        public ShowAllSettings(IAldeTix brasatecApp) : base()
        {
            // Path.Combine joins the parts with backslashes, which here forms a registry key path
            // rather than a file path.
            this._regPath = Path.Combine(brasatecApp.BaseRegistryPath, "Default Settings", "Default Show All Settings");
            SetupSettings();
            GetSettings();

            PropertyChanged += ShowAllSettings_PropertyChanged;
        }

        /// <summary>
        /// Each change is saved only under its own value name. SetProperty raises the event only
        /// when the value actually differs, so assigning the current value writes nothing.
        /// </summary>
        private void ShowAllSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(AskToClearGroupOnShowAll))
            {
                RegistryHelper.SaveRegistryKeyValue(this._regPath, "AskToClearGroupOnShowAll", this.AskToClearGroupOnShowAll);
            }

            if (e.PropertyName == nameof(ClearGroupOnShowAll))
            {
                RegistryHelper.SaveRegistryKeyValue(this._regPath, "ClearGroupOnShowAll", this.ClearGroupOnShowAll);
            }
        }

        private bool _askToClearGroupOnShowAll;
        public bool AskToClearGroupOnShowAll
        {
            get { return _askToClearGroupOnShowAll; }
            set { SetProperty(ref _askToClearGroupOnShowAll, value); }
        }

        private bool _clearGroupOnShowAll;
        public bool ClearGroupOnShowAll
        {
            get { return _clearGroupOnShowAll; }
            set { SetProperty(ref _clearGroupOnShowAll, value); }
        }

        protected override void SetupSettings()
        {
            RegistryHelper.CreateRegistryKey(_regPath, "AskToClearGroupOnShowAll", true);
            RegistryHelper.CreateRegistryKey(_regPath, "ClearGroupOnShowAll", true);
        }

        protected override void GetSettings()
        {
            AskToClearGroupOnShowAll = RegistryHelper.GetRegistryKeyValue(_regPath, "AskToClearGroupOnShowAll", true);
            ClearGroupOnShowAll = RegistryHelper.GetRegistryKeyValue(_regPath, "ClearGroupOnShowAll", true);
        }

        public void Dispose()
        {
            PropertyChanged -= ShowAllSettings_PropertyChanged;
        }
    }
}
