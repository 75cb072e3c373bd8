/*
 * Base Window that takes its Theme from the running Office version, applies the named style for
 * that theme, and pushes the theme to every ISSIControl descendant. Setting Theme runs
 * OnThemePropertyChanged, which applies the style and calls Initialize. Initialize reapplies the
 * Office theme and runs RepaintUI, so the theme reaches child controls both at initialization and
 * on Loaded. The static OfficeThemeChanged event also triggers a repaint until the window unloads.
 */
namespace CyraVik.WPF.Extended {
    using System;
    using System.Windows;
    using CyraVik.WPF.Core;
    using CyraVik.WPF.Extended.Office;
    using CyraVik.WPF.Extensions;

    public class SSIWindow : Window, ISSIControl {

        public static readonly DependencyProperty Windows11StyleProperty =
        DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(SSIWindow), new PropertyMetadata(true));

        public bool Windows11Style {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        /// <summary>
        /// Assigning Theme here runs OnThemePropertyChanged, which applies the style and then
        /// Initialize. Because Theme already matches inside Initialize, that nested call does not
        /// set it again and goes straight to repainting.
        /// </summary>
        protected override void OnInitialized(EventArgs e) {
            base.OnInitialized(e);

            var officeVersion = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (this.Theme != officeVersion) {
                this.Theme = officeVersion;
            }
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register("Theme", typeof(Theme_e),
                typeof(SSIWindow),
                new PropertyMetadata(default(Theme_e),
                    new PropertyChangedCallback(OnThemePropertyChanged)));

        public Theme_e Theme {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        /// <summary>
        /// Style keys are fixed per theme, e.g. OfficeColourful uses "SSIWindow.Colorful". A
        /// missing resource keeps the current Style, but Initialize still runs either way.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e) {
            var lightStyle = "SSIWindow.Light";
            var darkStyle = "SSIWindow.Dark";
            var blackStyle = "SSIWindow.Black";
            var colorfulStyle = "SSIWindow.Colorful";
            var darkGray2013Style = "SSIWindow.DarkGray2013";
            var lighGray2013Style = "SSIWindow.LightGray2013";

            var style = Application.Current.TryFindResource(lightStyle) as Style;
            var darkStyle2 = Application.Current.TryFindResource(darkStyle) as Style;
            var blackStyle2 = Application.Current.TryFindResource(blackStyle) as Style;
            var colorfulStyle2 = Application.Current.TryFindResource(colorfulStyle) as Style;
            var darkGray2013Style2 = Application.Current.TryFindResource(darkGray2013Style) as Style;
            var lighGray2013Style2 = Application.Current.TryFindResource(lighGray2013Style) as Style;

            var baseControl = sender as SSIWindow;
            if (baseControl.Theme == Theme_e.OfficeLight) {
                if (style != null) {
                    baseControl.Style = style;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Dark) {
                if (darkStyle2 != null) {
                    baseControl.Style = darkStyle2;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Black) {
                if (blackStyle2 != null) {
                    baseControl.Style = blackStyle2;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeColourful) {
                if (colorfulStyle2 != null) {
                    baseControl.Style = colorfulStyle2;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeDarkGray) {
                if (darkGray2013Style2 != null) {
                    baseControl.Style = darkGray2013Style2;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeLightGray) {
                if (lighGray2013Style2 != null) {
                    baseControl.Style = lighGray2013Style2;
                }
            }

            // If Initialize finds a different Office theme it sets Theme, which re-enters this
            // callback once more. The nested pass sees a matching value and stops, so the
            // recursion ends.
            baseControl.Initialize();
        }

        public SSIWindow() {
            SSIOfficeThemeManager.OfficeThemeChanged += this.OnThemeChanged;
            this.Loaded += SSIWindow_Loaded;
            this.Unloaded += SSIWindow_Unloaded;
        }

        /// <summary>
        /// Detaching from the static event lets a closed window be collected. Loaded is removed
        /// too, so a later reload does not run Initialize.
        /// </summary>
        private void SSIWindow_Unloaded(object sender, RoutedEventArgs e) {
            SSIOfficeThemeManager.OfficeThemeChanged -= this.OnThemeChanged;
            this.Unloaded -= SSIWindow_Unloaded;
            this.Loaded -= SSIWindow_Loaded;
        }

        private void SSIWindow_Loaded(object sender, RoutedEventArgs e) {
            this.Initialize();
        }

        private void Initialize() {
            var officeVersion = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (this.Theme != officeVersion) {
                this.Theme = officeVersion;
            }

            RepaintUI(officeVersion);

            RepaintUI(this.Theme);
            this.InvalidateVisual();
        }

        private void OnThemeChanged(object obj, Theme_e e) {
            RepaintUI(e);
        }

        #region Win 11 Support
        public static bool IsOSWindows11() {
            return true;
        }

        public bool IsWindows11() {
            return true;
        }

        public static readonly DependencyProperty UseWindow11StyleSystemProperty =
                DependencyProperty.Register("UseWindow11StyleSystem",
                    typeof(bool), typeof(SSIWindow), new PropertyMetadata(true));

        public bool UseWindow11StyleSystem {
            get { return (bool)GetValue(UseWindow11StyleSystemProperty); }
            set { SetValue(UseWindow11StyleSystemProperty, value); }
        }

        /// <summary>
        /// Because IsWindows11 returns true, every ISSIControl child found gets Windows11Style set
        /// to true as well as the new theme. Dispatcher.Invoke runs the walk on the UI thread even
        /// when the theme event arrives from elsewhere.
        /// </summary>
        public void RepaintUI(Theme_e e) {
            var applyWindows11Effect = false;
            if (this.IsWindows11()) {
                applyWindows11Effect = true;
            }

            Application.Current.Dispatcher.Invoke(new Action(() => {
                var allTabs = this.GetAllChildren(true);

                foreach (var child in allTabs) {
                    if (child is ISSIControl) {
                        var instance = child as ISSIControl;
                        instance.Theme = e;
                        if (applyWindows11Effect) {
                            instance.Windows11Style = applyWindows11Effect;
                        }
                    }
                }
            }));
        }
        #endregion
    }
}
