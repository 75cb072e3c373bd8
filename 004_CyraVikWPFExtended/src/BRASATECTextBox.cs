/*
 * A TextBox that takes its theme from the detected Office version when initialized. On each theme
 * change it replaces its Style with an application resource named after its runtime type and the
 * theme. The theme callback is the only place the Style is switched.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Class BRASATECTextBox.
    /// Implements the <see cref="System.Windows.Controls.TextBox" />
    /// Implements the <see cref="CyraVik.WPF.Core.ISSIControl" />
    /// </summary>
    /// <seealso cref="System.Windows.Controls.TextBox" />
    /// <seealso cref="CyraVik.WPF.Core.ISSIControl" />
    public class BRASATECTextBox : TextBox, ISSIControl
    {
        /// <summary>
        /// The windows 11 style property
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(BRASATECTextBox), new PropertyMetadata(true));

        /// <summary>
        /// Gets or sets a value indicating whether [windows11 style].
        /// </summary>
        /// <value><c>true</c> if [windows11 style]; otherwise, <c>false</c>.</value>
        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        /// <summary>
        /// The initial value is Default, which matches no branch in OnThemePropertyChanged, so the
        /// Style given in XAML stays until another theme arrives.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e),
            typeof(BRASATECTextBox), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e ofdv = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            // The comparison avoids setting a local value when the theme already matches, so a
            // binding on Theme survives; a differing value overwrites it and triggers
            // OnThemePropertyChanged.
            if (Theme != ofdv)
            {
                Theme = ofdv;
            }
        }

        /// <summary>
        /// Light, Office_2015, Office_2019 and O365Enterprise share the Light style, while Dark and
        /// Black get their own. A theme with no matching branch, or a resource that is not found,
        /// leaves Style unchanged.
        /// </summary>
        static public void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Keys are built from the runtime type name, for example "BRASATECTextBox.Black", so a
            // derived class looks up its own keys.
            Style sL = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style sD = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style sB = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            BRASATECTextBox ss = sender as BRASATECTextBox;

            // For example, Theme = Office_2019 fails the first three tests and lands in the last
            // branch, which applies the "BRASATECTextBox.Light" style.
            if (ss.Theme == Theme_e.Light || ss.Theme == Theme_e.Office_2015)
            {
                if (sL != null)
                {
                    ss.Style = sL;
                }
            }

            else if (ss.Theme == Theme_e.Dark)
            {
                if (sD != null)
                {
                    ss.Style = sD;
                }
            }

            else if (ss.Theme == Theme_e.Black)
            {
                if (sB != null)
                {
                    ss.Style = sB;
                }
            }

            else if (ss.Theme == Theme_e.Office_2019 || ss.Theme == Theme_e.O365Enterprise)
            {
                if (sL != null)
                {
                    ss.Style = sL;
                }
            }
        }
    }
}
