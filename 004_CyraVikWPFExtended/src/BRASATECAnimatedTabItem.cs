/*
 * A tab item with its own Theme and a string Header, meant for use inside
 * BRASATECAnimatedTabControl. Every Theme change looks up a style by runtime type name and suffix
 * and applies it if found. It then calls Repaint with the item's own Theme value.
 */
using System.Security.Permissions;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Core;

namespace CyraVik.WPF.Extended
{
    public class BRASATECAnimatedTabItem : BRASATECTabItem, ISSIControl
    {
        /// <summary>
        /// Header is registered on this type as a string, and its wrapper hides the inherited
        /// Header. Code typed as this class reads this property, while code typed as TabItem reads
        /// the base one.
        /// </summary>
        public static readonly DependencyProperty HeaderProperty =
            DependencyProperty.Register(
                "Header",
                typeof(string),
                typeof(BRASATECAnimatedTabItem),
                new PropertyMetadata(string.Empty)
            );
        public string Header
        {
            get => (string)GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }

        /// <summary>
        /// Follow_Application is the default, and it tells the owning tab control to repaint this
        /// item with the control's theme when the item is selected.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register(
            "Theme",
            typeof(Theme_e),
            typeof(BRASATECAnimatedTabItem),
            new PropertyMetadata(Theme_e.Follow_Application, OnThemePropertyChanged)
        );
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var ctrl = sender as BRASATECAnimatedTabItem;
            
                // Light, Office_2013, Office_2010 and Colorful select the light style, while
                // Follow_Application selects none.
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
            // Repaint runs for every new value, including Follow_Application, where no style was
            // applied.
            ctrl.Repaint(ctrl.Theme);
        }
    }
}
