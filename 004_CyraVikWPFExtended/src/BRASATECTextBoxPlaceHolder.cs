/*
 * A TextBox that carries a Placeholder string and, like the other themed controls, takes its theme
 * from the detected Office version on initialization. It switches its Style from application
 * resources when the theme changes. Unlike those controls, its resource keys are fixed strings
 * rather than built from the runtime type name.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class BRASATECTextBoxPlaceHolder : TextBox, ISSIControl
    {
        /// <summary>
        /// The windows 11 style property
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(BRASATECTextBoxPlaceHolder), new PropertyMetadata(true));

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
        /// There is no change callback, so setting Placeholder only stores the string; the default
        /// is null.
        /// </summary>
        public static readonly DependencyProperty PlaceholderProperty =
            DependencyProperty.Register("Placeholder", typeof(string),
                typeof(BRASATECTextBoxPlaceHolder),
                    new PropertyMetadata(null));

        /// <summary>
        /// Starts at Default, which no branch in OnThemePropertyChanged handles, so the initial
        /// Style is kept until a concrete theme is set.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e),
            typeof(BRASATECTextBoxPlaceHolder), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));

        public string Placeholder
        {
            get { return (string)GetValue(PlaceholderProperty); }
            set { SetValue(PlaceholderProperty, value); }
        }

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e ofdv = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            // The set is skipped when the value already matches, so a binding or XAML value on
            // Theme is kept; a differing Office theme overwrites it locally and fires
            // OnThemePropertyChanged.
            if (Theme != ofdv)
            {
                Theme = ofdv;
            }
        }

        static public void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Because the keys are fixed, a subclass resolves the same three styles as this class
            // instead of keys named after itself.
            Style sL = Application.Current.TryFindResource("BRASATECTextBoxPlaceHolderControlTemplate.Light") as Style;
            Style sD = Application.Current.TryFindResource("BRASATECTextBoxPlaceHolderControlTemplate.Dark") as Style;
            Style sB = Application.Current.TryFindResource("BRASATECTextBoxPlaceHolderControlTemplate.Black") as Style;

            BRASATECTextBoxPlaceHolder ss = sender as BRASATECTextBoxPlaceHolder;

            // Light, Office_2015, Office_2019 and O365Enterprise all map to the Light style, and
            // Dark and Black each have their own. Each branch skips a null lookup, so a missing
            // resource leaves the current Style.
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
