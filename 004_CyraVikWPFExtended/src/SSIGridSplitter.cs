/*
 * GridSplitter that carries Theme and Windows11Style dependency properties and swaps its Style
 * when Theme changes. The style is looked up in application resources under the runtime type name
 * plus .Light, .Dark or .Black. Unlike the combo box and the tree view, it reads no theme from
 * Office at initialization, so its style changes only when Theme is set from outside, for example
 * by a binding.
 */
using CyraVik.WPF.Core;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class SSIGridSplitter : GridSplitter, ISSIControl
    {
        /// <summary>
        /// Defaults to true and has no change callback; here it only stores a value.
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty
            = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIGridSplitter), new PropertyMetadata(true));

        public static readonly DependencyProperty ThemeProperty
            = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIGridSplitter), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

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

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // For this class the keys are SSIGridSplitter.Light, .Dark and .Black; a subclass
            // looks up keys under its own type name.
            var lightTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var control = sender as SSIGridSplitter;
            // OSDefault and OSDefaultDark map to the Light style, just like Classic. Office, other
            // unlisted values and missing resources leave Style as it is. The callback runs only
            // on a real change, so a Theme left at its default value never applies a themed style.
            if (control.Theme == Theme_e.Classic || control.Theme == Theme_e.Light)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
            else if (control.Theme == Theme_e.Dark)
            {
                if (darkTheme != null)
                {
                    control.Style = darkTheme;
                }
            }
            else if (control.Theme == Theme_e.Black)
            {
                if (blackTheme != null)
                {
                    control.Style = blackTheme;
                }
            }
            else if (control.Theme == Theme_e.OSDefault || control.Theme == Theme_e.OSDefaultDark)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
        }
    }
}
