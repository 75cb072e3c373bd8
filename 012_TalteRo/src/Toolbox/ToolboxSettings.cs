/*
 * Loads the toolbox's startup dock position from the registry. The constructor creates the key
 * path and a default value of Left, then reads the stored value as an int and casts it back to
 * TaskPaneDockPosition. Nothing is written back when StartupDockPosition changes later.
 * HookupEvents, UnhookEvents and Dispose do nothing.
 */
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Registry;
using TalteRo.Settings;
using System;

namespace TalteRo.Toolbox
{
    public class ToolboxSettings : IToolboxSettings
    {
        #region Props
        private readonly IAldeTix _ssiApp;
        private string _regPath;

        public TaskPaneDockPosition StartupDockPosition { get; set; }
        #endregion
        #region Constructors
        public ToolboxSettings(IAldeTix elvaZaApp)
        {
            _ssiApp = elvaZaApp;
            // Built by plain concatenation, giving BaseRegistryPath\Default Settings\Default
            // Toolbox Settings.
            _regPath = _ssiApp.BaseRegistryPath + "\\Default Settings\\Default Toolbox Settings";
            SetupSettings();
            GetSettings();
        }
        private void SetupSettings()
        {
            // The key path is created before the value, which is written with Left as its default.
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath,
                                             "StartupDockPosition",
                                             TaskPaneDockPosition.Left);
        }
        private void GetSettings()
        {
            // The default is passed as an int so the stored number can be cast back to the enum; a
            // missing value yields Left.
            StartupDockPosition = (TaskPaneDockPosition)RegistryHelper.GetRegistryKeyValue(_regPath,
                                                                                           "StartupDockPosition",
                                                                                           (int)TaskPaneDockPosition.Left);
        }
        #endregion
        #region IHasEvents

        public bool EventsHookedUp { get; private set; }

        public void HookupEvents()
        {
        }

        public void UnhookEvents()
        {
        }

        #endregion
        #region IDisposable

        public void Dispose()
        {
            return;
        }
        #endregion
    }
}
