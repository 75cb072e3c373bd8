/*
 * A scroll viewer that takes over wheel scrolling for content placed directly inside it, moving
 * the vertical offset by the raw wheel delta and marking the wheel event handled. Its
 * OnInitialized does not derive a theme. Theme therefore stays Follow_Application unless it is
 * set, and no themed style is applied until it changes.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CyraVik.WPF.Core;

namespace CyraVik.WPF.Extended
{
    public class BRASATECScrollViewer : ScrollViewer, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register(
            "Windows11Style",
            typeof(bool),
            typeof(BRASATECScrollViewer),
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
            typeof(BRASATECScrollViewer),
            new PropertyMetadata(Theme_e.Follow_Application, OnThemePropertyChanged)
        );
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);
        }

        /// <summary>
        /// Acts only when the event source's logical Parent is a BRASATECScrollViewer; otherwise the
        /// event is left unhandled for normal processing.
        /// </summary>
        protected override void OnPreviewMouseWheel(MouseWheelEventArgs e)
        {
            base.OnPreviewMouseWheel(e);
            FrameworkElement elem = e.Source as FrameworkElement;
            if (elem == null)
                return;
            // Parent is the logical parent, so an element nested deeper, such as inside a panel,
            // does not qualify and keeps the default wheel behavior.
            DependencyObject dObj = elem.Parent;
            if (dObj == null)
                return;
            if (!(dObj is BRASATECScrollViewer))
                return;
            BRASATECScrollViewer targetCtrl = (BRASATECScrollViewer)elem.Parent;

            // A negative delta moves down. With offset 100, delta -120, extent 1000 and viewport
            // 400, the target is 220, which is within 600, so the viewer scrolls to 220. A target
            // past 600 scrolls to the bottom instead.
            if (e.Delta < 0)
            {
                if (targetCtrl.VerticalOffset - e.Delta <= (targetCtrl.ExtentHeight - targetCtrl.ViewportHeight))
                {
                    targetCtrl.ScrollToVerticalOffset(targetCtrl.VerticalOffset - e.Delta);
                }
                else
                {
                    targetCtrl.ScrollToBottom();
                }
            }
            else
            {
                // A positive delta moves up by the same amount, so offset 300 and delta 120 give
                // 180.
                if (targetCtrl.VerticalOffset + e.Delta > 0)
                {
                    targetCtrl.ScrollToVerticalOffset(targetCtrl.VerticalOffset - e.Delta);
                }
                else
                {
                    targetCtrl.ScrollToTop();
                }
            }
            // Handling the preview event keeps the bubbling MouseWheel from reaching handlers that
            // skip handled events, so the viewer's own wheel handling does not scroll a second
            // time.
            e.Handled = true;
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Style keys use the runtime type name plus a suffix, for example
            // BRASATECScrollViewer.Black, and keys that are not found leave Style unchanged.
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var ctrl = sender as BRASATECScrollViewer;
            
                // Office_2013, Office_2010 and Colorful share the light style with Light, while
                // Follow_Application selects nothing.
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
