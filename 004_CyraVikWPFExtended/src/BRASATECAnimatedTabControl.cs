/*
 * Keeps a pointer notch under the selected tab. When the control's own selection changes, it
 * repaints the newly selected BRASATECAnimatedTabItem, adds up header widths to find that tab's
 * centre, and passes the value to the first BRASATECAnimatedTabControlBorder in the visual tree.
 * Theme starts as Follow_Application and is replaced at initialization by a theme derived from the
 * Office application version. Each Theme change swaps Style for an application resource named
 * after the runtime type.
 */
using System;
using CyraVik.WPF.Core;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Tab control that repaints the selected tab item and moves a pointer notch on a
    /// BRASATECAnimatedTabControlBorder in its template to the centre of that tab's header.
    /// </summary>
    public class BRASATECAnimatedTabControl : TabControl, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register(
            "Windows11Style",
            typeof(bool),
            typeof(BRASATECAnimatedTabControl),
            new PropertyMetadata(true)
        );
        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register(
            "Theme",
            typeof(Theme_e),
            typeof(BRASATECAnimatedTabControl),
            new PropertyMetadata(Theme_e.Follow_Application, OnThemePropertyChanged)
        );
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        public BRASATECAnimatedTabControl() : base()
        {
            this.SelectionChanged += OnBRASATECAnimatedTabControlSelectionChanged;
        }

        /// <summary>
        /// Depth-first search of the visual tree that returns the first
        /// BRASATECAnimatedTabControlBorder found, or null before the template is applied.
        /// </summary>
        private DependencyObject GetAnimatedBorder(DependencyObject parent)
        {
            // Children are visited in index order, and each subtree is searched fully before the
            // next sibling, so the first border in that order wins even if there are others.
            int count = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < count; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);
                if (child is BRASATECAnimatedTabControlBorder)
                    return child;
                else
                {
                    DependencyObject grandExist = GetAnimatedBorder(child);
                    if (grandExist != null)
                        return grandExist;
                }
            }

            return null;
        }

        private void OnBRASATECAnimatedTabControlSelectionChanged(object sender, 
            System.Windows.Controls.SelectionChangedEventArgs e)
        {
            var animatedControl = sender as BRASATECAnimatedTabControl;
            if (animatedControl == null)
                return;
            // SelectionChanged bubbles, so without this check a ListBox or ComboBox inside a tab
            // would reach this handler and move the notch.
            if (e.OriginalSource != animatedControl)
                return;
            // No added item means the selection was cleared, and the notch stays where it was.
            if (e.AddedItems.Count == 0)
                return;
            // This is the centre of the selected header, measured from the left of the first item.
            // Widths 80, 100 and 60 with the third selected give 80 + 100 + 30 = 210. If the
            // selected item is not found, all widths are summed.
            var middlePoint = 0.0;

            // Each item is cast to BRASATECAnimatedTabItem, so any other item type gives null and
            // throws on ActualWidth.
            foreach (var item in animatedControl.Items)
            {
                var tabItem = item as BRASATECAnimatedTabItem;
                if (tabItem == e.AddedItems[0])
                {
                    // An item left on Follow_Application is repainted with the control's Theme, so
                    // it takes the theme resolved at control level.
                    if (tabItem.Theme == Theme_e.Follow_Application)
                    {
                        tabItem.Repaint(Theme);
                    }
                    else
                    {
                        tabItem.Repaint(tabItem.Theme);
                    }
                    middlePoint += (tabItem.ActualWidth / 2);
                    break;
                }
                middlePoint += tabItem.ActualWidth;
            }

            var animatedBorder = GetAnimatedBorder(animatedControl) as BRASATECAnimatedTabControlBorder;
            // The call is null-conditional, so when the template has no border yet, the width sum
            // is discarded.
            animatedBorder?.RedrawBorder(middlePoint);
        }

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);
            // OnInitialized runs after markup-set properties, so a Theme given in XAML is replaced
            // whenever it differs from the derived theme, and that change fires
            // OnThemePropertyChanged.
            Theme_e refreshedTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != refreshedTheme)
            {
                Theme = refreshedTheme;
            }
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Resource keys are the runtime type name plus a suffix, for example
            // BRASATECAnimatedTabControl.Dark, so a derived class looks up its own name. A missing
            // resource leaves Style unchanged.
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var ctrl = sender as BRASATECAnimatedTabControl;
            
                // Light, Office_2013, Office_2010 and Colorful all map to the light style.
                // Follow_Application and any other value match no branch and keep the current
                // Style.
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
