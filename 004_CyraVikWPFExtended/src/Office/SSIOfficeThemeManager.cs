using System;
using CyraVik.WPF.Core;
using Microsoft.Win32;

namespace CyraVik.WPF.Extended.Office
{
    /// <summary>
    /// Maps the Office UI theme the user chose (HKCU Software\Microsoft\Office\NN.0\Common, "UI Theme") to a Theme_e.
    /// </summary>
    public static class SSIOfficeThemeManager
    {
        public static event EventHandler<Theme_e> OfficeThemeChanged;

        public static Theme_e GetThemeFromOfficeVersion(int version)
        {
            if (version <= 0)
                return Theme_e.Light;
            int value;
            using (var key = Registry.CurrentUser.OpenSubKey($@"Software\Microsoft\Office\{version}.0\Common"))
                value = Convert.ToInt32(key?.GetValue(version <= 12 ? "Theme" : "UI Theme", 0) ?? 0);
            // Office 2013 (15): 2 is dark gray; 2016 and later: 3 dark gray, 4 black.
            if (version == 15)
                return value == 2 ? Theme_e.Dark : Theme_e.Light;
            return value == 3 ? Theme_e.Dark : value == 4 ? Theme_e.Black : Theme_e.Light;
        }
    }
}
