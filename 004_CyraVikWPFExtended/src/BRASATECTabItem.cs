/*
 * A themed TabItem that takes its theme from the detected Office version when initialized, swaps
 * in a Style named after its runtime type and theme, and then passes the same theme down to each
 * ISSIControl in its logical subtree. OnThemePropertyChanged looks up the style and calls Repaint,
 * which collects descendants through GetControls; each descendant whose Theme changes runs its own
 * theme callback in turn. The owning BRASATECTabControl also calls Repaint on the selected tab.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Class BRASATECTabItem.
    /// Implements the <see cref="System.Windows.Controls.TabItem" />
    /// Implements the <see cref="CyraVik.WPF.Core.ISSIControl" />
    /// </summary>
    /// <seealso cref="System.Windows.Controls.TabItem" />
    /// <seealso cref="CyraVik.WPF.Core.ISSIControl" />
    public class BRASATECTabItem : TabItem, ISSIControl
    {
        /// <summary>
        /// The windows 11 style property
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(BRASATECTabItem), new PropertyMetadata(true));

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
        /// The theme property
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e),
            typeof(BRASATECTabItem), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));

        /// <summary>
        /// Gets or sets the theme.
        /// </summary>
        /// <value>The theme.</value>
        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        /// <summary>
        /// Raises the <see cref="FrameworkElement.Initialized" /> event. This method is invoked whenever <see cref="FrameworkElement.IsInitialized" /> is set to true internally.
        /// </summary>
        /// <param name="e">The <see cref="RoutedEventArgs" /> that contains the event data.</param>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // The theme is set only when it differs, so a binding or XAML value that already
            // matches stays in place; otherwise the Office-derived value replaces it as a local
            // value and fires OnThemePropertyChanged.
            Theme_e ofdv = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != ofdv)
            {
                Theme = ofdv;
            }
        }

        /// <summary>
        /// Froms the tab item.
        /// </summary>
        /// <param name="item">The item.</param>
        /// <returns>BRASATECTabItem.</returns>
        public static BRASATECTabItem FromTabItem(TabItem item)
        {
            // Returns a new tab with default property values; nothing is read from the given item.
            return new BRASATECTabItem();
        }

        /// <summary>
        /// Walks the logical tree depth-first: each child of type T is added before its own
        /// descendants, and parent itself is never included. For a tab holding a Grid that holds a
        /// TextBox, asking for FrameworkElement yields [Grid, TextBox]. A null parent gives an
        /// empty list.
        /// </summary>
        public static List<T> GetControls<T>(DependencyObject parent) where T : DependencyObject
        {
            List<T> result = new ();

            if(parent != null)
            {
                var children = LogicalTreeHelper.GetChildren(parent);

                foreach (object child in children)
                {
                    if((child as T) != null)
                    {
                        result.Add(child as T);
                    }

                    // A child that is not a DependencyObject, such as a plain string Content,
                    // becomes null here, hits the null check and adds nothing.
                    var subChildren = GetControls<T>(child as DependencyObject) as List<T>;
                    foreach(var subChild in subChildren)
                    {
                        result.Add(subChild);
                    }
                }
            }



            return result;
        }

        /// <summary>
        /// Keys come from the runtime type name, for example "BRASATECTabItem.Dark". Light,
        /// Office_2015, Office_2019 and O365Enterprise all use the Light style. Default matches no
        /// branch, and a missing resource also leaves the current Style.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Style sL = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style sD = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style sB = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            BRASATECTabItem ss = sender as BRASATECTabItem;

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

            // This runs for every theme value, Default included, so descendants follow this tab
            // even when no style was found.
            ss.Repaint(ss.Theme);
        }

        /// <summary>
        /// Only ISSIControl descendants whose Theme differs from e are touched, so a nested tab
        /// whose own callback calls Repaint does not update the same controls again. Windows11Style
        /// is set to true only on the controls being updated.
        /// </summary>
        public void Repaint(Theme_e e)
        {
            var controls = BRASATECTabItem.GetControls<FrameworkElement>(this);
            foreach (FrameworkElement control in controls)
            {
                if(control is ISSIControl)
                {
                    ISSIControl isc = control as ISSIControl;
                    if (e != isc.Theme)
                    {
                        isc.Windows11Style = true;
                        isc.Theme = e;
                    }
                }
            }
        }
    }
}
