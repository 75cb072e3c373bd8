/*
 * A Label subclass with an extra string Text property. It derives its Theme from the Office
 * application version at initialization. On each Theme change it swaps its Style for an
 * application resource named after its runtime type and theme.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    public class BRASATECSelectableTextBlock : Label, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register(
            "Windows11Style",
            typeof(bool),
            typeof(BRASATECSelectableTextBlock),
            new PropertyMetadata(true)
        );
        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        /// <summary>
        /// Label text
        /// </summary>
        /// 
        public static readonly DependencyProperty TextProperty =
            DependencyProperty.Register(
                "Text",
                typeof(string),
                typeof(BRASATECSelectableTextBlock),
                new PropertyMetadata(null)
            );
        /// <summary>
        /// Text starts as null and is separate from Label.Content, and nothing in this class copies
        /// one to the other.
        /// </summary>
        public string Text
        {
            get => (string)GetValue(TextProperty);
            set => SetValue(TextProperty, value);
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register(
            "Theme",
            typeof(Theme_e),
            typeof(BRASATECSelectableTextBlock),
            new PropertyMetadata(Theme_e.Follow_Application, OnThemePropertyChanged)
        );
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            // This runs after markup-set properties, so a Theme given in XAML is overwritten when
            // it differs from the derived value, and only an actual change reaches
            // OnThemePropertyChanged.
            Theme_e refreshedTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != refreshedTheme)
            {
                Theme = refreshedTheme;
            }
        }
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Keys such as BRASATECSelectableTextBlock.Light are looked up in application
            // resources. A subclass looks up its own type name, and a missing key leaves Style as
            // it was.
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var ctrl = sender as BRASATECSelectableTextBlock;
            
                // Light, Office_2013, Office_2010 and Colorful map to the light style.
                // Follow_Application or any unlisted value leaves Style unchanged.
                if ((ctrl as ISSIControl).Theme == Theme_e.Light || (ctrl as ISSIControl).Theme == Theme_e.Office_2013)
                {
                    if (lightStyle != null) { ctrl.Style = lightStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Dark)
                {
                    if (darkStyle != null) { ctrl.Style = darkStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Black)
                {
                    if (blackStyle != null) { ctrl.Style = blackStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Office_2010 || (ctrl as ISSIControl).Theme == Theme_e.Colorful)
                {
                    if (lightStyle != null) { ctrl.Style = lightStyle; }
                }
            
        }
    }
}
