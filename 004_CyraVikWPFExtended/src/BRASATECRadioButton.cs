/*
 * A RadioButton that derives its Theme from the Office application version at initialization. On
 * each Theme change it assigns a light, dark or black Style from application resources keyed by
 * its runtime type name. An optional override then replaces that style with OverridingStyle when
 * OverrideStyle is true and the new Theme equals OverrideStyleWhenThemeIs. The override properties
 * have no change callbacks and are read only when Theme changes, so set them before Theme, or in
 * markup.
 */
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Windows;
using System.Windows.Controls;

using CyraVik.WPF.Core;

namespace CyraVik.WPF.Extended
{
    public class BRASATECRadioButton : RadioButton, ISSIControl
    {
        #region Dependency Properties

        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(Boolean), typeof(BRASATECRadioButton), new PropertyMetadata(true));
        public bool Windows11Style
        {
            get { return (bool)GetValue(BRASATECRadioButton.Windows11StyleProperty); }
            set
            {
                SetValue(BRASATECRadioButton.Windows11StyleProperty, value);
            }
        }
        /// <summary>
        /// This takes effect only inside the Theme callback; toggling it alone does not restyle the
        /// button.
        /// </summary>
        public static readonly DependencyProperty OverrideStyleProperty = DependencyProperty.Register("OverrideStyle", typeof(Boolean), typeof(BRASATECRadioButton), new PropertyMetadata(false));
        public bool OverrideStyle
        {
            get { return (bool)GetValue(OverrideStyleProperty); }
            set
            {
                SetValue(OverrideStyleProperty, value);
            }
        }

        /// <summary>
        /// It is compared with the new Theme for equality, so only one theme value can trigger the
        /// override.
        /// </summary>
        public static readonly DependencyProperty OverrideStyleWhenThemeIsProperty = DependencyProperty.Register("OverrideStyleWhenThemeIs", typeof(Theme_e), typeof(BRASATECRadioButton), new PropertyMetadata(Theme_e.Default));
        public Theme_e OverrideStyleWhenThemeIs
        {
            get { return (Theme_e)GetValue(OverrideStyleWhenThemeIsProperty); }
            set
            {
                SetValue(OverrideStyleWhenThemeIsProperty, value);
            }
        }

        /// <summary>
        /// A null value turns the override into a no-op and keeps the theme-mapped style.
        /// </summary>
        public static readonly DependencyProperty OverridingStyleProperty = DependencyProperty.Register("OverridingStyle", typeof(Style), typeof(BRASATECRadioButton), new PropertyMetadata((PropertyChangedCallback)null));
        public Style OverridingStyle
        {
            get { return (Style)GetValue(OverridingStyleProperty); }
            set
            {
                SetValue(OverridingStyleProperty, value);
            }
        }

        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECRadioButton), new PropertyMetadata(Theme_e.Office, new PropertyChangedCallback(OnThemePropertyChanged)));

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(BRASATECRadioButton.ThemeProperty); }
            set
            {
                SetValue(BRASATECRadioButton.ThemeProperty, value);
            }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // Assigning a different Theme here fires the callback, which applies both the theme
            // style and any override. Equal values fire nothing.
            var VersionTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (Theme != VersionTheme)
            {
                Theme = VersionTheme;
                return;
            }
        }

        public static void OnThemePropertyChanged(System.Windows.DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var light = (Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style);
            var dark = (Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style);
            var black = (Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style);

            var obj = sender as BRASATECRadioButton;

            // Default, Light, VeryDark and Custom map to the light style, SemiDark to the dark one
            // and Blackout to the black one. Office and unmatched values keep the current Style.
            if (obj.Theme == Theme_e.Default || obj.Theme == Theme_e.Light)
            {
                if (light != null)
                {
                    obj.Style = light;
                }
            }
            else if (obj.Theme == Theme_e.SemiDark)
            {
                if (dark != null)
                {
                    obj.Style = dark;
                }
            }
            else if (obj.Theme == Theme_e.Blackout)
            {
                if (black != null)
                {
                    obj.Style = black;
                }
            }
            else if (obj.Theme == Theme_e.VeryDark || obj.Theme == Theme_e.Custom)
            {
                if (light != null)
                {
                    obj.Style = light;
                }
            }

            // Example: with OverrideStyle true and OverrideStyleWhenThemeIs Blackout, Theme
            // changing to Blackout first sets the black style, then OverridingStyle replaces it.
            // With Theme Office no theme style applies, but the override still can if
            // OverrideStyleWhenThemeIs is Office.
            if (obj.OverrideStyle)
            {
                if (obj.Theme == obj.OverrideStyleWhenThemeIs)
                {
                    var style = obj.OverridingStyle;

                    if (style != null)
                    {
                        obj.Style = style;
                    }
                }

                return;
            }
        }

        #endregion
    }
}
