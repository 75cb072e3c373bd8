/*
 * Restyles a toggle button from application resources whenever its Theme changes, with a separate
 * set of styles for the iOS-switch look. During initialization it derives Theme from the Office
 * application version, so the first matching style is applied through the Theme callback.
 * IOSToggleSwitch is read only inside that callback. Setting it after the theme has been applied
 * has no visible effect until Theme changes again.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls.Primitives;

namespace CyraVik.WPF.Extended
{
    public partial class SSIToggleButton : ToggleButton, ISSIControl
    {
        public SSIToggleButton()
        {
            InitializeComponent();
        }
        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIToggleButton), new PropertyMetadata(true));

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }
        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIToggleButton), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        /// <summary>
        /// OnInitialized runs after markup properties have been applied. As a result, a Theme set
        /// in XAML is replaced by the one derived from the Office version whenever the two differ.
        /// </summary>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            Theme_e theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != theme)
            {
                Theme = theme;
            }
        }

        public bool IOSToggleSwitch
        {
            get { return (bool)GetValue(IOSToggleSwitchProperty); }
            set { SetValue(IOSToggleSwitchProperty, value); }
        }
        public static readonly DependencyProperty IOSToggleSwitchProperty =
            DependencyProperty.Register("IOSToggleSwitch", typeof(bool), typeof(SSIToggleButton), new PropertyMetadata(defaultValue: false));

        public string ImageName
        {
            get { return (string)GetValue(ImageNameProperty); }
            set { SetValue(ImageNameProperty, value); }
        }
        public static readonly DependencyProperty ImageNameProperty =
            DependencyProperty.Register("ImageName", typeof(string), typeof(SSIToggleButton), new PropertyMetadata(null));

        /// <summary>
        /// Windows11 and Windows11Light use the light style, Windows11Dark the dark one, and Black
        /// the black one. VisualStudio and Dynamic also fall back to light. Any other value, or a
        /// missing resource, keeps the current Style.
        /// </summary>
        public static void OnThemePropertyChanged(
            DependencyObject sender,
            DependencyPropertyChangedEventArgs e)
        {
            var control = sender as SSIToggleButton;
            // With IOSToggleSwitch true and Theme Windows11Dark, the looked-up key becomes
            // "SSIToggleButton.Dark.IOSToggleSwitch".
            var switchStyle = control.IOSToggleSwitch ? ".IOSToggleSwitch" : string.Empty;

            var lightStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Light{switchStyle}") as Style);
            var darkStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Dark{switchStyle}") as Style);
            var blackStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Black{switchStyle}") as Style);

            if (control.Theme == Theme_e.Windows11 || control.Theme == Theme_e.Windows11Light)
            {
                if (lightStyle != null)
                {
                    control.Style = lightStyle;
                }
            }
            else if (control.Theme == Theme_e.Windows11Dark)
            {
                if (darkStyle != null)
                {
                    control.Style = darkStyle;
                }
            }
            else if (control.Theme == Theme_e.Black)
            {
                if (blackStyle != null)
                {
                    control.Style = blackStyle;
                }
            }
            else if (control.Theme == Theme_e.VisualStudio || control.Theme == Theme_e.Dynamic)
            {
                if (lightStyle != null)
                {
                    control.Style = lightStyle;
                }
            }
        }
    }
}
