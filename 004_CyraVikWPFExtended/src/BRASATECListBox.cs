/*
 * A ListBox whose Style follows a Theme value. At initialization the theme is taken from the
 * detected Office application version. Each change of Theme runs a callback that looks up Style
 * resources in application resources and assigns the one matching the new theme. Item containers
 * are created as SSIListBoxItem instances.
 */
#region Using

using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;

using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using CyraVik.WPF.Core;


#endregion

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// List box that restyles itself from application resources named after its runtime type plus
    /// ".Light", ".Dark" or ".Black", and generates BRASATECListBoxItem containers.
    /// </summary>
    public class BRASATECListBox : ListBox, ISSIControl
    {
        #region Dependency Properties

        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(Boolean), typeof(BRASATECListBox), new PropertyMetadata(true));

        public bool Windows11Style
        {
            get { return (bool)GetValue(BRASATECListBox.Windows11StyleProperty); }
            set
            {
                SetValue(BRASATECListBox.Windows11StyleProperty, value);
            }
        }

        /// <summary>
        /// The default is Office, and the callback maps no style for Office. A list box whose theme
        /// stays Office keeps whatever Style it was given.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECListBox), new PropertyMetadata(Theme_e.Office, new PropertyChangedCallback(OnThemePropertyChanged)));

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(BRASATECListBox.ThemeProperty); }
            set
            {
                SetValue(BRASATECListBox.ThemeProperty, value);
            }
        }

        private static void OnThemePropertyChanged(System.Windows.DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Keys come from the runtime type name. A subclass named, say, MyList looks up
            // "MyList.Light", "MyList.Dark" and "MyList.Black", not the base names, and a missing
            // resource yields null.
            var light = (Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style);
            var dark = (Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style);
            var black = (Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style);

            var OBJ = sender as BRASATECListBox;

            // Default, Light and Custom take the light style, SemiDark and VeryDark the dark one,
            // and Blackout the black one. If the matching resource is missing, or the theme is
            // another value such as Office, Style is left unchanged.
            switch (OBJ.Theme)
            {
                case Theme_e.Default:
                case Theme_e.Light:
                case Theme_e.Custom:
                    if (light != null)
                    {
                        OBJ.Style = light;
                    }
                    break;
                case Theme_e.SemiDark:
                case Theme_e.VeryDark:
                    if (dark != null)
                    {
                        OBJ.Style = dark;
                    }
                    break;
                case Theme_e.Blackout:
                    if (black != null)
                    {
                        OBJ.Style = black;
                    }
                    break;
                default:
                    break;
            }
        }

        #endregion


        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // OnInitialized runs after values from markup are applied, so a Theme set in XAML is
            // replaced by the Office-derived theme whenever the two differ. Assigning Theme fires
            // the callback, which applies the style; when the values are equal, no callback fires.
            var VersionTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (Theme != VersionTheme)
            {
                Theme = VersionTheme;
                return;
            }
        }

        /// <summary>
        /// Each item container is a BRASATECListBoxItem, so items pick up that type's styling.
        /// </summary>
        protected override System.Windows.DependencyObject GetContainerForItemOverride()
        {
            // WPF calls this for each item that is not already a container, so every generated row
            // gets a fresh container.
            return new SSIListBoxItem();
        }
    }
}
