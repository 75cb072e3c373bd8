/*
 * Border that restyles itself from a Theme value. On initialization it takes the theme derived
 * from the reported Office application version. Each change of Theme or OverridingStyle looks up
 * styles in the application resources, keyed by the runtime type name plus ".Light", ".Dark" or
 * ".Black", and a non-null OverridingStyle then replaces whichever theme style was picked. During
 * rendering the border copies its Theme to a child that implements ISSIControl, so nested themed
 * controls follow it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    public class BRASATECBorder : Border, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty =
        DependencyProperty.Register("Windows11Style", typeof(bool), typeof(BRASATECBorder), new PropertyMetadata(true));

        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        public static readonly DependencyProperty OverridingStyleProperty =
        DependencyProperty.Register("OverridingStyle", typeof(Style), typeof(BRASATECBorder), new PropertyMetadata(null, OnOverridingStylePropertyChanged));
        public Style OverridingStyle
        {
            get => (Style)GetValue(OverridingStyleProperty);
            set => SetValue(OverridingStyleProperty, value);
        }

        private static void OnOverridingStylePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            OnThemePropertyChanged(d, e);
        }

        public static readonly DependencyProperty ThemeProperty =
        DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECBorder), new PropertyMetadata(Theme_e.WINDOWS, OnThemePropertyChanged));
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        /// <summary>
        /// Runs after XAML properties are applied. The theme computed from the Office version
        /// replaces any Theme set in markup.
        /// </summary>
        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(
                Extension.GetOfficeApplicationVersion()
                );

            // When the detected theme equals the current value, no property change happens, so
            // OnThemePropertyChanged is not invoked from here.
            if (Theme != theme)
            {
                Theme = theme;
            }
        }


        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Styles are looked up by type name plus a suffix, for example "BRASATECBorder.Dark"; a
            // subclass needs its own keys.
            Style LightTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style DarkTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style BlackTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            // The callback is registered only on this type's properties, so the cast is expected
            // to succeed.
            BRASATECBorder control = sender as BRASATECBorder;

            // now set the right theme...
            if (control.Theme == Theme_e.WINDOWS || control.Theme == Theme_e.WINDOWS_DARK)
            {
                if (LightTheme != null)
                {
                    control.Style = LightTheme;
                }
            }

            // then DARK
            else if (control.Theme == Theme_e.DARK)
            {
                if (DarkTheme != null)
                {
                    control.Style = DarkTheme;
                }

            }

            // then BLACK
            else if (control.Theme == Theme_e.BLACK)
            {
                if (BlackTheme != null)
                {
                    control.Style = BlackTheme;
                }

            }

            // fallback to light theme for UNDEFINED value
            else if (control.Theme == Theme_e.UNDEFINED || control.Theme == Theme_e.LIGHT)
            {
                if (LightTheme != null)
                {
                    control.Style = LightTheme;
                }

            }

            // Applied last, so a non-null OverridingStyle always wins over the theme style chosen
            // above, even when no theme style was found.
            if(control.OverridingStyle!=null)
            {
                control.Style = control.OverridingStyle;
            }
        }

        /// <summary>
        /// Runs on every render pass. The child's Theme is reassigned each time, so a theme change
        /// on the border reaches the child at the next render.
        /// </summary>
        protected override void OnRender(DrawingContext dc)
        {
            base.OnRender(dc);


            // propagate theme to children
            ISSIControl childControl = Child as ISSIControl;
            if (childControl != null)
            {
                childControl.Theme = Theme;
            }
        }
    }
}
