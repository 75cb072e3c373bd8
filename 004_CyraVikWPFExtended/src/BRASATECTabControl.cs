using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Exceptions;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Class BRASATECTabControl.
    /// Implements the <see cref="System.Windows.Controls.TabControl" />
    /// Implements the <see cref="CyraVik.WPF.Core.ISSIControl" />
    /// </summary>
    /// <seealso cref="System.Windows.Controls.TabControl" />
    /// <seealso cref="CyraVik.WPF.Core.ISSIControl" />
    public class BRASATECTabControl : TabControl, ISSIControl
    {
        /// <summary>
        /// The windows 11 style property
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(BRASATECTabControl), new PropertyMetadata(true));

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
            typeof(BRASATECTabControl), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));

        /// <summary>
        /// The enable templating with items source and content template property
        /// </summary>
        public static readonly DependencyProperty EnableTemplatingWithItemsSourceAndContentTemplateProperty =
                DependencyProperty.Register("EnableTemplatingWithItemsSourceAndContentTemplate", typeof(bool),
                typeof(BRASATECTabControl), new PropertyMetadata(false));

        /// <summary>
        /// Gets or sets a value indicating whether [enable templating with items source and content template].
        /// </summary>
        /// <value><c>true</c> if [enable templating with items source and content template]; otherwise, <c>false</c>.</value>
        public bool EnableTemplatingWithItemsSourceAndContentTemplate
        {
            get { return (bool)GetValue(EnableTemplatingWithItemsSourceAndContentTemplateProperty); }
            set { SetValue(EnableTemplatingWithItemsSourceAndContentTemplateProperty, value); }
        }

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
        /// Initializes static members of the <see cref="BRASATECTabControl"/> class.
        /// </summary>
        static BRASATECTabControl()
        {
            // The override keeps Top as the default and adds a change callback, so border
            // thickness is recomputed whenever the strip moves.
            TabStripPlacementProperty.OverrideMetadata(typeof(BRASATECTabControl),
                new FrameworkPropertyMetadata(Dock.Top, OnTabControlStripPlacementChanged));
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BRASATECTabControl"/> class.
        /// </summary>
        public BRASATECTabControl()
        {
            SelectionChanged += OnBRASATECTabControlSelectionChanged;
        }

        /// <summary>
        /// Called when [tab control strip placement changed].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        private static void OnTabControlStripPlacementChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            if (sender is BRASATECTabControl tc)
            {
                // Items that are not a BRASATECTabItem, for example plain data objects supplied
                // by ItemsSource, are skipped.
                List<BRASATECTabItem> tabs = tc.Items.OfType<BRASATECTabItem>().ToList();
                if (tabs != null && tabs.Any())
                {
                    if (tc.TabStripPlacement == Dock.Top)
                    {
                        // Only the outer ends get a side edge. With a single tab, first and last
                        // are the same item, so the later assignment wins and it ends up 0,1,1,0
                        // with no left edge.
                        tabs.FirstOrDefault().BorderThickness = new Thickness(1, 1, 0, 0);
                        tabs.LastOrDefault().BorderThickness = new Thickness(0, 1, 1, 0);

                        // The loop runs from 1 to Count-2, so with two tabs it does nothing and
                        // with three it touches only the middle tab.
                        for (int i = 1; i < tabs.Count - 1; i++)
                        {
                            tabs[i].BorderThickness = new Thickness(0, 1, 0, 0);
                        }
                    }
                    else if (tc.TabStripPlacement == Dock.Bottom)
                    {
                        tabs.FirstOrDefault().BorderThickness = new Thickness(1, 0, 0, 1);
                        tabs.LastOrDefault().BorderThickness = new Thickness(0, 0, 1, 1);

                        for (int i = 1; i < tabs.Count - 1; i++)
                        {
                            tabs[i].BorderThickness = new Thickness(0, 0, 0, 1);
                        }
                    }
                    else
                    {
                        // Left and Right placements clear every edge, whereas
                        // SetTabControlHeaderBorder leaves those placements untouched.
                        for (int i = 0; i < tabs.Count; i++)
                        {
                            tabs[i].BorderThickness = new Thickness(0);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Subscribed to the default collection view, so adding or removing tabs re-applies the
        /// edge borders. An emptied collection keeps whatever borders the remaining state had.
        /// </summary>
        private void OnItemsCollectionCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            if (sender is ItemCollection c)
            {
                if(c.Count != 0)
                {
                    SetTabControlHeaderBorder(c);
                }
            }
        }

        /// <summary>
        /// Called when [BRASATEC tab control selection changed].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="SelectionChangedEventArgs"/> instance containing the event data.</param>
        private void OnBRASATECTabControlSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // make sure that the tab control changed the selection
            if (!(sender is BRASATECTabControl tc))
                return;

            // SelectionChanged bubbles, so a nested Selector such as a ComboBox inside a tab would
            // otherwise trigger a repaint here.
            if (e.OriginalSource != tc)
                return;

            foreach (object item in tc.Items)
            {
                if (item is BRASATECTabItem sitem)
                {
                    if (sitem.IsSelected)
                    {
                        // A tab left at Default follows the control's own theme; a tab with an
                        // explicit theme keeps it.
                        if (sitem.Theme == Theme_e.Default)
                        {
                            sitem.Repaint(Theme);
                        }
                        else
                        {
                            sitem.Repaint(sitem.Theme);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Raises the <see cref="FrameworkElement.Initialized" /> event. This method is invoked whenever <see cref="FrameworkElement.IsInitialized" /> is set to true internally.
        /// </summary>
        /// <param name="e">The <see cref="RoutedEventArgs" /> that contains the event data.</param>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // The Office version decides the theme at initialization and overrides any Theme set
            // in XAML. Skipping an equal value avoids a redundant style lookup in the change
            // callback.
            Theme_e ofdv = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != ofdv)
            {
                Theme = ofdv;
            }

            ICollectionView view = CollectionViewSource.GetDefaultView(Items);
            view.CollectionChanged += OnItemsCollectionCollectionChanged;

            // The null check comes after Items has already been passed to GetDefaultView above, so
            // it does not guard that call.
            if (Items is not null)
            {
                if (Items.Count != 0)
                {
                    SetTabControlHeaderBorder(Items);
                }
            }
        }

        /// <summary>
        /// Returns override for container element.
        /// (Derived from <see cref="System.Windows.Controls.ItemsControl" />.)
        /// </summary>
        /// <returns>Overriden container element.</returns>
        protected override DependencyObject GetContainerForItemOverride()
        {
            // When the flag is off, generated containers are plain TabItem instances and
            // SetTabControlHeaderBorder throws on them.
            if (!EnableTemplatingWithItemsSourceAndContentTemplate)
            {
                return base.GetContainerForItemOverride();
            }

            // FromTabItem returns a fresh BRASATECTabItem and copies nothing from the base
            // container.
            return base.GetContainerForItemOverride() is TabItem TI
                ? BRASATECTabItem.FromTabItem(TI)
                : null;
        }

        /// <summary>
        /// Returns whether the given item qualifies as its own container.
        /// (Derived from <see cref="System.Windows.Controls.ItemsControl" />.)
        /// </summary>
        /// <param name="item">Item to check type on.</param>
        /// <returns>True if the item is of correct type.</returns>
        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return item is BRASATECTabItem;
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Styles are looked up by runtime type name plus a suffix, for example
            // "BRASATECTabControl.Dark". A subclass therefore needs its own keys, and a missing key
            // leaves the current style unchanged.
            Style sL = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style sD = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style sB = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            BRASATECTabControl ss = sender as BRASATECTabControl;

            // Office_2015, Office_2019 and O365Enterprise all map to the Light style. Default
            // matches no branch, so the style is left as it is.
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

        /// <summary>
        /// Sets the tab control header border.
        /// </summary>
        /// <param name="collection">The collection.</param>
        /// <exception cref="CyraVikException">Please set EnableTemplatingWithItemsSourceAndContentTemplate to true and use a DataTemplate inside of the BRASATECTabControl's ContentTemplate
        /// to display your ItemsSource. Override the ItemSource object ToString() to set the header of the tab.</exception>
        public void SetTabControlHeaderBorder(ItemCollection collection)
        {
            //http://stackoverflow.com/questions/1225018/wpf-resize-tab-control-tabitem-header-to-fit-text

            List<BRASATECTabItem> tabs = new();

            // Without templating every item must already be a BRASATECTabItem, and the cast failure
            // is rethrown with guidance for the caller.
            if (!EnableTemplatingWithItemsSourceAndContentTemplate)
            {

                try
                {
                    tabs = collection.Cast<BRASATECTabItem>().ToList();
                }
                catch (InvalidCastException ex)
                {
                    throw new CyraVikException("Please set EnableTemplatingWithItemsSourceAndContentTemplate to true and use a DataTemplate inside of the BRASATECTabControl's ContentTemplate" +
                        " " +
                        "to display your ItemsSource. Override the ItemSource object ToString() to set the header of the tab.", ex);
                }
            }
            else
            {
                List<object> objs = new();
                foreach (object item in collection)
                {
                    objs.Add(item);
                }

                // Data items are wrapped in new BRASATECTabItem objects that are not in the visual
                // tree, so borders set on those wrappers never reach the displayed headers.
                tabs = objs.Select(x =>
                {
                    return x is BRASATECTabItem item ? item : new BRASATECTabItem() { DataContext = x };
                }).ToList();

            }

            if (tabs.Count == 0)
            {
                return;
            }

            // Left and Right placements are not handled here, so earlier borders persist when the
            // strip is on a side.
            if (this.TabStripPlacement == Dock.Top)
            {
                tabs.FirstOrDefault().BorderThickness = new Thickness(1, 1, 0, 0);
                tabs.LastOrDefault().BorderThickness = new Thickness(0, 1, 1, 0);

                for (int i = 1; i < tabs.Count - 1; i++)
                {
                    tabs[i].BorderThickness = new Thickness(0, 1, 0, 0);
                }
            }
            else if (this.TabStripPlacement == Dock.Bottom)
            {
                tabs.FirstOrDefault().BorderThickness = new Thickness(1, 0, 0, 1);
                tabs.LastOrDefault().BorderThickness = new Thickness(0, 0, 1, 1);

                for (int i = 1; i < tabs.Count - 1; i++)
                {
                    tabs[i].BorderThickness = new Thickness(0, 0, 0, 1);
                }
            }

        }
    }

}
