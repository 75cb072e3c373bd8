/*
 * Extends the Xceed DoubleUpDown with a Theme dependency property, default Dark, whose callback
 * assigns a Style found under the runtime type name plus .Light, .Dark or .Black. OnInitialized
 * applies the theme that SSIOfficeThemeManager.GetThemeFromOfficeVersion returns for
 * Extension.GetOfficeApplicationVersion(). When that theme equals the current value, it calls the
 * callback by hand, because setting an equal value raises no change.
 */
using System;
using System.Windows;
using Xceed.Wpf.Toolkit;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// An extended WPF DoubleUpDown control.
    /// </summary>
    public class SSIDoubleUpDown : DoubleUpDown, ISSIControl
    {
        /// <summary>
        /// The W11 apperance DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIDoubleUpDown), new PropertyMetadata(true));
        /// <summary>
        /// Gets or sets the boolean value for the W11 style appearance.
        /// </summary>
        public bool Windows11Style
        {
            // Defaults to true and is registered without a callback, so a new value does not
            // trigger a restyle.
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        /// <summary>
        /// The theme DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIDoubleUpDown), new PropertyMetadata(Theme_e.Dark, new PropertyChangedCallback(OnThemePropertyChanged)));
        /// <summary>
        /// Gets or sets the theme type.
        /// </summary>
        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }
        /// <summary>
        /// OnInitialized event method.
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e theme = Office.SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            // Take the case where the derived theme is Light and Theme is still Dark. The
            // assignment below then raises OnThemePropertyChanged through the property system. Had
            // both been Dark, nothing would fire, which is why the else branch passes a synthetic
            // event with equal old and new values.
            if (Theme != theme)
            {
                Theme = theme;
            }
            else
            {
                OnThemePropertyChanged(this, new DependencyPropertyChangedEventArgs(ThemeProperty, theme, theme));
            }
        }

        /// <summary>
        /// Method called when the Theme property changes. Used to update the style.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Each lookup uses the concrete type name, giving keys such as SSIDoubleUpDown.Dark.
            // An absent resource comes back as null, and its branch is then skipped.
            var light = Application.Current.TryFindResource($"{sender.GetType().Name}.Light") as Style;
            var dark = Application.Current.TryFindResource($"{sender.GetType().Name}.Dark") as Style;
            var black = Application.Current.TryFindResource($"{sender.GetType().Name}.Black") as Style;

            SSIDoubleUpDown control = sender as SSIDoubleUpDown;

            // The callback ignores e and reads the stored Theme. Only one branch can match, and a
            // theme whose style resource is missing leaves the existing Style in place.
            if ((control.Theme == Theme_e.Light || control.Theme == Theme_e.MacLight) && light != null)
            {
                control.Style = light;
            }
            else if ((control.Theme == Theme_e.Dark || control.Theme == Theme_e.MacDark) && dark != null)
            {
                control.Style = dark;
            }
            else if ((control.Theme == Theme_e.Black || control.Theme == Theme_e.MacBlack) && black != null)
            {
                control.Style = black;
            }
            else if ((control.Theme == Theme_e.MacVIP || control.Theme == Theme_e.OfficeVIP) && light != null)
            {
                // The VIP themes fall back to the light style.
                control.Style = light;
            }
        }
    }
}
