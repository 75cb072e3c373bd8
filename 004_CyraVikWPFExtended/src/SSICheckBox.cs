using System;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// An extended WPF CheckBox control.
    /// </summary>
    public class SSICheckBox : CheckBox, ISSIControl
    {
        /// <summary>
        /// The W11 apperance DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSICheckBox), new PropertyMetadata(true));
        /// <summary>
        /// Gets or sets the boolean value for the W11 style appearance.
        /// </summary>
        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        /// <summary>
        /// The override style DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty OverrideStyleProperty = DependencyProperty.Register("OverrideStyle", typeof(bool), typeof(SSICheckBox), new PropertyMetadata(false));
        /// <summary>
        /// Gets or sets the boolean value for the OverrideStyle property.
        /// </summary>
        public bool OverrideStyle
        {
            get { return (bool)GetValue(OverrideStyleProperty); }
            set { SetValue(OverrideStyleProperty, value); }
        }

        /// <summary>
        /// The OverrideStyleWhenThemeIs DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty OverrideStyleWhenThemeIsProperty = DependencyProperty.Register("OverrideStyleWhenThemeIs", typeof(Theme_e), typeof(SSICheckBox), new PropertyMetadata(Theme_e.Light));
        /// <summary>
        /// Gets or sets the theme type.
        /// </summary>
        public Theme_e OverrideStyleWhenThemeIs
        {
            get { return (Theme_e)GetValue(OverrideStyleWhenThemeIsProperty); }
            set { SetValue(OverrideStyleWhenThemeIsProperty, value); }
        }

        /// <summary>
        /// The OverridingStyle DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty OverridingStyleProperty = DependencyProperty.Register("OverridingStyle", typeof(Style), typeof(SSICheckBox), new PropertyMetadata(null));
        /// <summary>
        /// Gets or sets the Style value for the OverridingStyle type.
        /// </summary>
        public Style OverridingStyle
        {
            get { return (Style)GetValue(OverridingStyleProperty); }
            set { SetValue(OverridingStyleProperty, value); }
        }

        /// <summary>
        /// The theme DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSICheckBox), new PropertyMetadata(Theme_e.Dark, new PropertyChangedCallback(OnThemePropertyChanged)));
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
            // Style keys come from the runtime type name, so a subclass needs its own ".Light",
            // ".Dark" and ".Black" entries.
            var light = Application.Current.TryFindResource($"{sender.GetType().Name}.Light") as Style;
            var dark = Application.Current.TryFindResource($"{sender.GetType().Name}.Dark") as Style;
            var black = Application.Current.TryFindResource($"{sender.GetType().Name}.Black") as Style;

            SSICheckBox control = sender as SSICheckBox;

            if ((control.Theme == Theme_e.Light || control.Theme == Theme_e.MacLight) && light != null)
            {
                control.Style = light;
            }
            else if (control.Theme == Theme_e.Dark || control.Theme == Theme_e.MacDark || control.Theme == Theme_e.Black || control.Theme == Theme_e.MacBlack)
            {
                if (dark != null)
                {
                    control.Style = dark;
                }

                // In this branch, black and dark are assigned without a null check, so a missing
                // resource sets Style to null and the control falls back to its default look.
                if (control.Windows11Style)
                {
                    if (control.Theme == Theme_e.Black || control.Theme == Theme_e.MacBlack)
                    {
                        control.Style = black;
                    }
                    else if (control.Theme == Theme_e.MacDark || control.Theme == Theme_e.MacVIP)
                    {
                        control.Style = dark;
                    }
                }
            }
            else if ((control.Theme == Theme_e.MacVIP || control.Theme == Theme_e.OfficeVIP) && light != null)
            {
                control.Style = light;
            }

            // OVERRIDE STYLE --> IF ANY

            if (control.OverrideStyle && control.Theme == control.OverrideStyleWhenThemeIs && control.OverridingStyle != null)
            {
                control.Style = control.OverridingStyle;
            }
        }
    }
}
