/*
 * GroupBox whose Style follows a Theme dependency property that is first set from the Office
 * application version. In OnInitialized the theme is computed. If it differs from the current
 * Theme, assigning it runs OnThemePropertyChanged. That callback looks up a style keyed by the
 * runtime type name plus a suffix and assigns it when the resource exists.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class SSIGroupBox : GroupBox, ISSIControl
    {
        /// <summary>
        /// Defaults to true and has no change callback, so changing it does not restyle the
        /// control.
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty
            = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIGroupBox), new PropertyMetadata(true));

        public static readonly DependencyProperty ThemeProperty
            = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIGroupBox), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        /// <summary>
        /// The keys come from the runtime type, so a subclass of SSIGroupBox needs resources under
        /// its own name, for example its name followed by .Light.
        /// </summary>
        private static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            string controlName = sender.GetType().Name;
            var lightTheme = Application.Current.TryFindResource(controlName + ".Light") as Style;
            var darkTheme = Application.Current.TryFindResource(controlName + ".Dark") as Style;
            var blackTheme = Application.Current.TryFindResource(controlName + ".Black") as Style;
            var control = sender as SSIGroupBox;
            // Office and any value without a case fall to default and keep the current Style.
            // OSDefault and OSDefaultDark reuse the Light style. An absent resource is skipped,
            // leaving the previous style in place.
            switch (control.Theme)
            {
                default:
                    break;

                case Theme_e.Classic:
                case Theme_e.Light:
                    if (lightTheme != null)
                    {
                        control.Style = lightTheme;
                    }
                    break;

                case Theme_e.Dark:
                    if (darkTheme != null)
                    {
                        control.Style = darkTheme;
                    }
                    break;

                case Theme_e.Black:
                    if (blackTheme != null)
                    {
                        control.Style = blackTheme;
                    }
                    break;

                case Theme_e.OSDefault:
                case Theme_e.OSDefaultDark:
                    if (lightTheme != null)
                    {
                        control.Style = lightTheme;
                    }
                    break;
            }
        }

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);

            // When the current Theme already equals the Office-derived value, no assignment
            // happens and the callback does not run. Otherwise the setter writes a local value,
            // which replaces any one-way binding on Theme.
            var theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != theme)
            {
                Theme = theme;
            }
        }
    }
}
