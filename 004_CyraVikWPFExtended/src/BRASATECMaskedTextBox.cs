/*
 * An Xceed MaskedTextBox that restyles itself from application resources by theme. Initialization
 * replaces Theme with the one derived from the Office application version. The change callback
 * then picks a light, dark or black Style keyed by the runtime type name.
 */
#region Using

using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;

using CyraVik.WPF.Extensions;
using Xceed.Wpf.Toolkit;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;

#endregion

namespace CyraVik.WPF.Extended
{
    public class BRASATECMaskedTextBox : MaskedTextBox, ISSIControl
    {
        #region Dependency Properties

        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(Boolean), typeof(BRASATECMaskedTextBox), new PropertyMetadata(true));

        public bool Windows11Style
        {
            get { return (bool)GetValue(BRASATECMaskedTextBox.Windows11StyleProperty); }
            set
            {
                SetValue(BRASATECMaskedTextBox.Windows11StyleProperty, value);
            }
        }

        /// <summary>
        /// The default is Office. If the Office-derived theme is also Office, the assignment in
        /// OnInitialized is skipped and no style lookup happens.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECMaskedTextBox), new PropertyMetadata(Theme_e.Office, new PropertyChangedCallback(OnThemePropertyChanged)));

        

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(BRASATECMaskedTextBox.ThemeProperty); }
            set
            {
                SetValue(BRASATECMaskedTextBox.ThemeProperty, value);
            }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // This runs after markup values are applied, so a Theme set in XAML is overwritten
            // when it differs from this value.
            var VersionTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (Theme != VersionTheme)
            {
                Theme = VersionTheme;
                return;
            }

        }

        /// <summary>
        /// Each branch returns after its check, so at most one style is assigned per change.
        /// </summary>
        public static void OnThemePropertyChanged(System.Windows.DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var light = (Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style);
            var dark = (Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style);
            var black = (Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style);

            var OBJ = sender as BRASATECMaskedTextBox;

            if (OBJ.Theme == Theme_e.Default || OBJ.Theme == Theme_e.Light)
            {
                if (light != null)
                {
                    OBJ.Style = light;
                }

                return;
            }

            // Only SemiDark maps to the dark style, and a null lookup keeps the current Style.
            if (OBJ.Theme == Theme_e.SemiDark)
            {
                if (dark != null)
                {
                    OBJ.Style = dark;
                }

                return;
            }

            if (OBJ.Theme == Theme_e.Blackout)
            {
                if (black != null)
                {
                    OBJ.Style = black;
                }
                return;
            }

            // VeryDark and Custom also fall back to the light style, not the dark one. Office and
            // any other value match no branch and leave Style unchanged.
            if (OBJ.Theme == Theme_e.VeryDark || OBJ.Theme == Theme_e.Custom)
            {
                if (light != null)
                {
                    OBJ.Style = light;
                }

                return;
            }
        }

        #endregion
    }

}
