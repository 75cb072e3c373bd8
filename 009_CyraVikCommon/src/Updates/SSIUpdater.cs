using Microsoft.Win32;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Prism.Mvvm;
using CyraVik.Common.Files;
using CyraVik.Common.Globalization;
using CyraVik.Common.Logging;
using CyraVik.Common.Registry;
using CyraVik.Common.TextServices;
using CyraVik.Common.Updates;
using System;
using System.Diagnostics;
using System.Globalization;
using System.Runtime.InteropServices.ComTypes;
using System.Text.RegularExpressions;
using System.Timers;
using Microsoft.VisualBasic.FileIO;
using System.ComponentModel;

namespace CyraVik.Common.Updates
{
    public class AppVersion
    {
        public int Major;
        public int Minor;
        public int Build;
        public int Revision;

        public string ToString(char delimeter)
        {
            return string.Format("{0}{1}{2}{3}{4}{5}{6}",
                Major,
                delimeter,
                Minor,
                delimeter,
                Build,
                delimeter,
                Revision
            );
        }

        public static AppVersion FromVersionString(string version)
        {
            Match match = Regex.Match(version, @"\d+(\D)\d+");
            // A version with no delimiter between digits, such as "25", is rejected.
            if (!match.Success) throw new FormatException("Invalid version format");

            string delim = match.Groups[1].Value;
            // Split keeps empty parts, and any part that will not parse becomes zero below.
            string[] parts = version.Split(new string[] { delim }, StringSplitOptions.None);

            AppVersion appVersion = new AppVersion();
            // Missing parts default to zero: "4.1" becomes 4.1.0.0.
            TryGetPart(parts, 0, 0, ref appVersion.Major);
            TryGetPart(parts, 1, 0, ref appVersion.Minor);
            TryGetPart(parts, 2, 0, ref appVersion.Build);
            TryGetPart(parts, 3, 0, ref appVersion.Revision);
            return appVersion;
        }
        static void TryGetPart(
            string[] parts,
            int partNum,
            int defaultVal,
            ref int versionPartVariable)
        {
            try
            {
                // Any failure, whether a missing index, a non-number or an overflow, falls back to
                // the default.
                versionPartVariable = int.Parse(parts[partNum]);
            }
            catch (Exception)
            {
                // Pretty sure that it's an out of bounds exception
                // or a parse error. Since we want to have a default
                // for diff lengths, let's just use the default.
                versionPartVariable = defaultVal;
            }
        }
    }

    public class SSIUpdateSettings : BindableBase
    {
        #region Private Members

        /// <summary>
        /// Initializes a new instance of the <see cref="SSIUpdateSettings"/> class.
        /// </summary>
        /// <param name="RegistryPath">The registry path.</param>
        public SSIUpdateSettings(string RegistryPath)
        {
            this._registryPath = RegistryPath;

            this.LocalUpdatePath = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath, SSIUpdateSetting.LocalUpdatePath.ToString(), string.Empty);
            // With no stored value, the frequency is 1 and the method is 0 as enum numbers; the
            // same raw integers apply to whatever enum members they stand for.
            this.UpdateFrequency = (SSIUpdateFrequency)RegistryHelper.GetRegistryKeyValue<int>(this._registryPath, SSIUpdateSetting.UpdateFrequency.ToString(), 1);
            this.UpdateMethod = (SSIUpdateMethod)RegistryHelper.GetRegistryKeyValue<int>(this._registryPath, SSIUpdateSetting.UpdateMethod.ToString(), 0);
            string LastTimeChecked = RegistryHelper.GetRegistryKeyValue<string>(this._registryPath
                                     , SSIUpdateSetting.LastTimeChecked.ToString()
                                     , DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));

            // Stored dates are year-month-day; they are converted to month-day-year before the
            // exact parse, which throws if the conversion gives any other shape.
            LastTimeChecked = GlobalizationManager.ConvertDateToUSFormat(LastTimeChecked);
            this.LastTimeChecked = DateTime.ParseExact(LastTimeChecked, "MM-dd-yyyy", new CultureInfo("en-US"));

            // Save the last time checked key just in case it doesn't already exists
            RegistryHelper.SaveRegistryKeyValue(this._registryPath
                                              , SSIUpdateSetting.LastTimeChecked.ToString()
                                              , this.LastTimeChecked.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));

            // Register event to update the registry when the property changes
            this.PropertyChanged += this.SSIUpdateSettings_PropertyChanged;
        }

        private void SSIUpdateSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Save registry keys
            if (e.PropertyName == "LocalUpdatePath")
            {
                RegistryHelper.SaveRegistryKeyValue(this._registryPath, SSIUpdateSetting.LocalUpdatePath.ToString(), this.LocalUpdatePath);
            }
            if (e.PropertyName == "UpdateFrequency")
            {
                // The enum object itself is passed here, unlike the date below, which is saved as
                // a fixed-format string.
                RegistryHelper.SaveRegistryKeyValue(this._registryPath, SSIUpdateSetting.UpdateFrequency.ToString(), this.UpdateFrequency);
            }
            if (e.PropertyName == "UpdateMethod")
            {
                RegistryHelper.SaveRegistryKeyValue(this._registryPath, SSIUpdateSetting.UpdateMethod.ToString(), this.UpdateMethod);
            }
            if (e.PropertyName == "LastTimeChecked")
            {
                RegistryHelper.SaveRegistryKeyValue(this._registryPath, SSIUpdateSetting.LastTimeChecked.ToString(), this.LastTimeChecked.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            }
        }
        #endregion Private Members

        #region Public Members

        /// <summary>
        /// Gets or sets the update frequency.
        /// </summary>
        /// <value>
        /// The update frequency.
        /// </value>
        public SSIUpdateFrequency UpdateFrequency
        {
            get { return this._updateFrequency; }
            set { this.SetProperty(ref this._updateFrequency, value, "UpdateFrequency"); }
        }

        /// <summary>
        /// Gets or sets the update method.
        /// </summary>
        /// <value>
        /// The update method.
        /// </value>
        public SSIUpdateMethod UpdateMethod
        {
            get { return this._updateMethod; }
            set { this.SetProperty(ref this._updateMethod, value, "UpdateMethod"); }
        }

        /// <summary>
        /// Gets or sets the local update path.
        /// </summary>
        /// <value>
        /// The local update path.
        /// </value>
        public string LocalUpdatePath
        {
            get { return this._localUpdatePath; }
            set { this.SetProperty(ref this._localUpdatePath, value, "LocalUpdatePath"); }
        }

        /// <summary>
        /// Gets or sets the last update check date.
        /// </summary>
        /// <value>
        /// The last update check.
        /// </value>
        public DateTime LastTimeChecked
        {
            get { return this._lastTimeChecked; }
            set { this.SetProperty(ref this._lastTimeChecked, value, "LastTimeChecked"); }
        }

        #endregion Public Members

        #region Private Members

        /// <summary>
        /// The _registry path
        /// </summary>
        private string _registryPath;
        /// <summary>
        /// The _update frequency
        /// </summary>
        private SSIUpdateFrequency _updateFrequency;
        /// <summary>
        /// The _update method
        /// </summary>
        private SSIUpdateMethod _updateMethod;
        /// <summary>
        /// The _local update path
        /// </summary>
        private string _localUpdatePath;
        /// <summary>
        /// The _last time checked
        /// </summary>
        private DateTime _lastTimeChecked;
        #endregion Private Members
    }

    public class HandleGetter
    {
        public static IntPtr TryGetMainWindowHandle(Process process, int timeout = 5)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            // A busy loop with no sleep, polling for the whole timeout in seconds; zero means the
            // window has not been created yet.
            while (sw.Elapsed.TotalSeconds < timeout)
            {
                // ToInt32 throws on a 64-bit process if the handle does not fit in 32 bits.
                int mainWindowHandle = process.MainWindowHandle.ToInt32();
                if (mainWindowHandle != 0)
                {
                    sw.Stop();
                    return new IntPtr(mainWindowHandle);
                }
            }

            // Zero means no main window appeared before the timeout ran out.
            return IntPtr.Zero;
        }
    }
}
