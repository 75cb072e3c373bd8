/*
 * Base UserControl that takes its Theme from the running Office version, picks one of six named
 * styles for that theme, and on Loaded pushes the theme to every ISSIControl descendant. Loaded
 * controls are also added to a static dictionary. The static constructor may start a WMI watcher
 * on an Office registry value for the current user, and each change event sets IsWindows11 on
 * every visible registered control on the UI thread. Unloaded and Dispose detach the instance from
 * the static theme event; Dispose also removes it from the dictionary.
 */
namespace CyraVik.WPF.Extended {
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Management;
    using System.Security.Principal;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using Microsoft.Win32;
    using CyraVik.WPF.Core;
    using CyraVik.WPF.Extended.Office;
    using CyraVik.WPF.Extensions;

    public class SSIUserControl : UserControl, ISSIControl, IDisposable {

        public static readonly DependencyProperty Windows11StyleProperty =
                DependencyProperty.Register(nameof(Windows11Style), typeof(bool),
                    typeof(SSIUserControl), new PropertyMetadata(true));

        public bool Windows11Style {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        #region Win 11
        /// <summary>
        /// Static map from each initialized control to the Windows 11 flag it was given; it holds
        /// strong references until Dispose removes an entry.
        /// </summary>
        static Dictionary<SSIUserControl, bool> Controls = new Dictionary<SSIUserControl, bool>();
        /// <summary>
        /// Set only when the static constructor finds the registry value; otherwise it stays null.
        /// </summary>
        static ManagementEventWatcher watcher = null;

        /// <summary>
        /// Runs once per process before the first instance. The key path ends in the host
        /// application's name, e.g. "...\ExternalFeatureOverrides\powerpoint", and no watcher is
        /// created if that value does not exist yet.
        /// </summary>
        static SSIUserControl() {
            // For the lifetime of the app, we should monitor whether this value gets 
            // changed from under it, that way we can update the theme.
            var calling = GetCallingSSIAddInApplication();
            string subKey = @"SOFTWARE\Microsoft\Office\16.0\Common\ExperimentConfigs\ExternalFeatureOverrides\" + calling;
            string valueNameToCheck = "Microsoft.Office.UXPlatform.FluentSVRefresh";

            var ret = RegistryValueExists(Registry.CurrentUser, subKey, valueNameToCheck);
            if (ret == false) {
                return;
            }

            // Win 11 branch
            var current = WindowsIdentity.GetCurrent();
            // WMI registry events do not support HKEY_CURRENT_USER, so the query targets
            // HKEY_USERS with the user's SID as the first path segment. Backslashes are doubled
            // for the WQL string literal, e.g. "SOFTWARE\Microsoft" becomes "SOFTWARE\\Microsoft".
            watcher = new ManagementEventWatcher(
                new WqlEventQuery("SELECT * FROM RegistryValueChangeEvent WHERE Hive = 'HKEY_USERS'" +
                    " AND KeyPath='" + current.User.Value + "\\\\" + subKey.Replace(@"\", @"\\") + "'" +
                    " AND ValueName='" + valueNameToCheck + "'"));

            // Removing the handler before adding it ensures it is attached only once.
            watcher.EventArrived -= new EventArrivedEventHandler(Watcher_EventArrived);
            watcher.EventArrived += new EventArrivedEventHandler(Watcher_EventArrived);
            watcher.Start();
        }

        /// <summary>
        /// Returns true only when the key opens and the value is present. A missing key, a missing
        /// value or any exception, such as denied access, gives false. The key is disposed by the
        /// using block.
        /// </summary>
        public static bool RegistryValueExists(RegistryKey rootKey, string subKey, string valueName) {
            try {
                using (RegistryKey key = rootKey.OpenSubKey(subKey)) {
                    if (key != null) {
                        return key.GetValue(valueName) != null;
                    }

                    return false;
                }
            }
            catch (Exception) {
                return false;
            }
        }

        ~SSIUserControl() {
            Controls.Clear();
            if (watcher != null) {
                watcher.EventArrived -= new EventArrivedEventHandler(Watcher_EventArrived);
                watcher.Stop();
            }
        }

        /// <summary>
        /// WMI raises this on a background thread, so the update is marshalled through
        /// Dispatcher.Invoke because DependencyProperties can only be set on their owning UI
        /// thread. Controls that are Hidden or Collapsed keep their previous value.
        /// </summary>
        private static void Watcher_EventArrived(object sender, EventArrivedEventArgs e) {
            var ret = GetWindows11Value();
            Application.Current.Dispatcher.Invoke(new Action(() => {
                foreach (var instance in Controls) {
                    var baseControl = instance.Key as SSIUserControl;
                    if (baseControl.Visibility == Visibility.Visible) {
                        baseControl.IsWindows11 = ret;
                    }
                }
            }));
        }

        public static bool GetWindows11Value() {
            return true;
        }

        /// <summary>
        /// Maps the process name to the key segment used in the Office registry path: "WINPROJ"
        /// becomes "project" and "POWERPNT" becomes "powerpoint". Other names are returned
        /// lower-cased, without any ".exe".
        /// </summary>
        private static string GetCallingSSIAddInApplication() {
            var temp = System.Diagnostics.Process.GetCurrentProcess();
            var name = temp.ProcessName.ToLower();
            name = name.Replace(".exe", "");
            if (name == "winproj") {
                name = "project";
            }
            if (name == "powerpnt") {
                name = "powerpoint";
            }
            if (name == "excel") {
                name = "excel";
            }
            return name;
        }

        /// <summary>
        /// On build 22000 or later this returns true without reading the registry. Otherwise the
        /// stored value is read through its string form with bool.Parse, so "True" or "false"
        /// parse, while text such as "1" throws FormatException.
        /// </summary>
        public static bool GetWindows11Value2(string callingProcess) {
            if (Environment.OSVersion.Version.Build >= 22000) {
                return true;
            }
            else {
                string subKey = @"SOFTWARE\Microsoft\Office\16.0\Common\ExperimentConfigs\ExternalFeatureOverrides\" + callingProcess;
                string valueNameToCheck = "Microsoft.Office.UXPlatform.FluentSVRefresh";


                var ret = RegistryValueExists(Registry.CurrentUser, subKey, valueNameToCheck);
                if (ret == false) {
                    return false;
                }

                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(subKey)) {
                    if (key != null) {
                        object value = key.GetValue(valueNameToCheck);
                        if (value != null) {
                            return bool.Parse(value.ToString());
                        }
                    }
                }
            }

            return false;
        }

        public static readonly DependencyProperty IsWindows11Property =
            DependencyProperty.Register(nameof(IsWindows11), typeof(bool),
                typeof(SSIUserControl), new PropertyMetadata(false, OnWindows11Changed));

        public bool IsWindows11 {
            get { return (bool)GetValue(IsWindows11Property); }
            set { SetValue(IsWindows11Property, value); }
        }

        private static void OnWindows11Changed(DependencyObject d, DependencyPropertyChangedEventArgs e) {
        }
        #endregion

        /// <summary>
        /// Brush copied to Background only inside the designer; setting it has no effect at
        /// runtime.
        /// </summary>
        public static readonly DependencyProperty DesignTimeBackgroundProperty =
                DependencyProperty.Register("DesignTimeBackground", typeof(System.Windows.Media.Brush),
                    typeof(SSIUserControl),
                    new PropertyMetadata(new System.Windows.Media.SolidColorBrush(Colors.Transparent), new PropertyChangedCallback(OnDesignTimeBackgroundPropertyChanged)));

        public Brush DesignTimeBackground {
            get { return (Brush)GetValue(DesignTimeBackgroundProperty); }
            set { SetValue(DesignTimeBackgroundProperty, value); }
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register("Theme", typeof(Theme_e),
                typeof(SSIUserControl),
                new PropertyMetadata(default(Theme_e),
                    new PropertyChangedCallback(OnThemePropertyChanged)));

        public static readonly DependencyProperty WindowStyleProperty =
            DependencyProperty.Register("WindowStyle", typeof(WindowStyle),
                typeof(SSIUserControl), new PropertyMetadata(WindowStyle.SingleBorderWindow));

        public WindowStyle WindowStyle {
            get { return (WindowStyle)GetValue(WindowStyleProperty); }
            set { SetValue(WindowStyleProperty, value); }
        }

        public Theme_e Theme {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        /// <summary>
        /// Each instance subscribes to the static OfficeThemeChanged event. That event keeps the
        /// instance reachable until Unloaded or Dispose detaches the handler.
        /// </summary>
        public SSIUserControl() {
            SSIOfficeThemeManager.OfficeThemeChanged += this.OnThemeChanged;
            this.Loaded += SSIUserControl_Loaded;
            this.Unloaded += SSIUserControl_Unloaded;
        }


        private static void OnDesignTimeBackgroundPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e) {
            var baseControl = sender as SSIUserControl;
            if (baseControl == null) {
                return;
            }

            if (DesignerProperties.GetIsInDesignMode(baseControl)) {
                if (baseControl.DesignTimeBackground != null) {
                    baseControl.Background = baseControl.DesignTimeBackground;
                }
            }
        }

        /// <summary>
        /// Called on Loaded, once descendants exist: the theme for the current Office version is
        /// pushed to every ISSIControl child. The control is then added to Controls only once, so a
        /// second Loaded does not throw on a duplicate key.
        /// </summary>
        private void Initialize() {

            var officeVersion = Theme_e.Office2013Black;
            officeVersion = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            RepaintUI(officeVersion);
            this.InvalidateVisual();

            if (Controls.ContainsKey(this) == false) {
                var ret = GetWindows11Value();
                this.IsWindows11 = ret;
                Controls.Add(this, ret);
            }
        }

        private void OnThemeChanged(object obj, Theme_e e) {
            RepaintUI(e);
        }

        private void SSIUserControl_Loaded(object sender, RoutedEventArgs e) {
            this.Initialize();
        }

        /// <summary>
        /// Besides leaving the static theme event, this also detaches Loaded, so a control that is
        /// loaded again does not run Initialize a second time.
        /// </summary>
        private void SSIUserControl_Unloaded(object sender, RoutedEventArgs e) {
            SSIOfficeThemeManager.OfficeThemeChanged -= this.OnThemeChanged;
            this.Loaded -= SSIUserControl_Loaded;
            this.Unloaded -= SSIUserControl_Unloaded;
        }

        /// <summary>
        /// Assigning Theme here runs OnThemePropertyChanged, which applies the matching style
        /// before the control is loaded. Skipping the assignment when the value already matches
        /// avoids a redundant set.
        /// </summary>
        protected override void OnInitialized(EventArgs e) {
            base.OnInitialized(e);

            var officeVersion = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (this.Theme != officeVersion) {
                this.Theme = officeVersion;
            }
        }

        /// <summary>
        /// Each theme has its own fixed resource key, e.g. OfficeDarkGray uses
        /// "SSIUserControl.DarkGray2013". Unlike the tree view, the key does not follow the runtime
        /// type, so subclasses share these styles. A theme with no matching resource keeps the
        /// current Style.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e) {
            var lightStyle = "SSIUserControl.Light";
            var darkStyle = "SSIUserControl.Dark";
            var blackStyle = "SSIUserControl.Black";
            var colorfulStyle = "SSIUserControl.Colorful";
            var darkGray2013Style = "SSIUserControl.DarkGray2013";
            var lighGray2013Style = "SSIUserControl.LightGray2013";


            var style = Application.Current.TryFindResource(lightStyle) as Style;
            var darkStyle2 = Application.Current.TryFindResource(darkStyle) as Style;
            var blackStyle2 = Application.Current.TryFindResource(blackStyle) as Style;
            var colorfulStyle2 = Application.Current.TryFindResource(colorfulStyle) as Style;
            var darkGray2013Style2 = Application.Current.TryFindResource(darkGray2013Style) as Style;
            var lighGray2013Style2 = Application.Current.TryFindResource(lighGray2013Style) as Style;

            var baseControl = sender as SSIUserControl;
            if (baseControl.Theme == Theme_e.OfficeLight) {
                if (style != null) {
                    baseControl.Style = style;
                    return;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Dark) {
                if (darkStyle2 != null) {
                    baseControl.Style = darkStyle2;
                    return;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Black) {
                if (blackStyle2 != null) {
                    baseControl.Style = blackStyle2;
                    return;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeColourful) {
                if (colorfulStyle2 != null) {
                    baseControl.Style = colorfulStyle2;
                    return;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeDarkGray) {
                if (darkGray2013Style2 != null) {
                    baseControl.Style = darkGray2013Style2;
                    return;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeLightGray) {
                if (lighGray2013Style2 != null) {
                    baseControl.Style = lighGray2013Style2;
                    return;
                }
            }
        }

        public static readonly DependencyProperty UseWindow11StyleSystemProperty =
                DependencyProperty.Register("UseWindow11StyleSystem",
                    typeof(bool), typeof(SSIUserControl), new PropertyMetadata(true));

        public bool UseWindow11StyleSystem {
            get { return (bool)GetValue(UseWindow11StyleSystemProperty); }
            set { SetValue(UseWindow11StyleSystemProperty, value); }
        }

        /// <summary>
        /// Unhooks events and removes the control from the static map. SuppressFinalize stops the
        /// finalizer from running for this instance.
        /// </summary>
        public void Dispose() {
            SSIOfficeThemeManager.OfficeThemeChanged -= this.OnThemeChanged;
            this.Loaded -= SSIUserControl_Loaded;
            this.Unloaded -= SSIUserControl_Unloaded;
            Controls.Remove(this);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Reads the OS build number from HKLM. With UseWindow11StyleSystem set, the result is
        /// whether that build is 22000 or later (e.g. 22631 gives true, 19045 false); otherwise the
        /// Windows11Style property decides.
        /// </summary>
        private bool Window11StyleHandler() {
            var tempRegKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Windows NT\CurrentVersion");


            int currentBuild = int.Parse((string)tempRegKey.GetValue("CurrentBuild"));

            if (UseWindow11StyleSystem) {
                if (currentBuild >= 22000) {
                    return true;
                }

                return false;
            }

            return this.Windows11Style;
        }

        /// <summary>
        /// Dispatcher.Invoke runs the walk synchronously on the UI thread. Every ISSIControl found
        /// by GetAllChildren gets the theme, and Windows11Style is only ever set to true here,
        /// never cleared.
        /// </summary>
        public void RepaintUI(Theme_e e) {
            var applyWindows11Style = false;
            if (Window11StyleHandler()) {
                applyWindows11Style = true;
            }

            Application.Current.Dispatcher.Invoke(new Action(() => {
                var allTabs = this.GetAllChildren(true);

                foreach (var child in allTabs) {
                    if (child is ISSIControl) {
                        var instance = child as ISSIControl;
                        instance.Theme = e;
                        if (applyWindows11Style) {
                            instance.Windows11Style = applyWindows11Style;
                        }
                    }
                }
            }));
        }
    }
}
