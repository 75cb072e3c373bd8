/*
 * Templated control that keeps its own collection of BRASATECTreeViewItem objects and copies them
 * into the template's PART_Grid ItemsControl when Loaded fires. At initialization it takes a theme
 * from the Office application version. A change of Theme swaps in a style found by type name and
 * then passes the theme and ContentMargin down to every item. The order is OnInitialized, then the
 * Theme callback, then Loaded, where RunLoadMethod fills the grid. Items reach the grid only
 * during Loaded.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class SSIEnhancedTreeView : Control, ISSIControl
    {
        public static readonly DependencyProperty ThemeProperty
            = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIEnhancedTreeView), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        public static readonly DependencyProperty Windows11StyleProperty
            = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIEnhancedTreeView), new PropertyMetadata(true));

        /// <summary>
        /// Passed to each item whose own margin still counts as default, every time the theme is
        /// applied.
        /// </summary>
        public static readonly DependencyProperty ContentMarginProperty
            = DependencyProperty.Register("ContentMargin", typeof(Thickness), typeof(SSIEnhancedTreeView), new PropertyMetadata(default(Thickness)));

        /// <summary>
        /// The registered default collection is shared, so the constructor gives each instance
        /// its own collection.
        /// </summary>
        public static readonly DependencyProperty ItemsProperty
            = DependencyProperty.Register("Items", typeof(ObservableCollection<BRASATECTreeViewItem>), typeof(SSIEnhancedTreeView), new PropertyMetadata(new ObservableCollection<BRASATECTreeViewItem>(), OnItemsPropertyChanged));


        Dictionary<RowDefinition, BRASATECTreeViewItem> dictionary = new Dictionary<RowDefinition, BRASATECTreeViewItem>();

        public bool Windows11Style
        {
            get
            {
                return (bool)GetValue(Windows11StyleProperty);
            }
            set
            {
                SetValue(Windows11StyleProperty, value);
            }
        }

        public Thickness ContentMargin
        {
            get
            {
                return (Thickness)GetValue(ContentMarginProperty);
            }
            set
            {
                SetValue(ContentMarginProperty, value);
            }
        }

        public ObservableCollection<BRASATECTreeViewItem> Items
        {
            get
            {
                return (ObservableCollection<BRASATECTreeViewItem>)GetValue(ItemsProperty);
            }
            set
            {
                SetValue(ItemsProperty, value);
            }
        }

        private static void OnItemsPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // The items are copied into PART_Grid when the control has loaded.
        }

        public Theme_e Theme
        {
            get
            {
                return (Theme_e)GetValue(ThemeProperty);
            }
            set
            {
                SetValue(ThemeProperty, value);
            }
        }

        /// <summary>
        /// Assigned only by RunLoadMethod. It stays null until Loaded has run with an applied
        /// template that contains PART_Grid.
        /// </summary>
        private ItemsControl Grid { get; set; }

        protected override void OnInitialized(EventArgs e)
        {
            // The Loaded handler is attached here, before the theme is applied. The grid is then
            // filled later, once the control has loaded.
            Loaded += SSIEnhancedTreeView_Loaded;
            base.OnInitialized(e);

            // Setting Theme below raises OnThemePropertyChanged, which restyles the control and
            // re-themes the items. The guarded RefreshChildren call then runs that item pass
            // again. When the theme already matches, both are skipped.
            var theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != theme)
            {
                Theme = theme;
                if (Items != null)
                {
                    RefreshChildren(this, theme);
                }
            }
        }

        public SSIEnhancedTreeView()
        {
            // SetCurrentValue gives each instance its own collection instead of the shared
            // registered default. It keeps the value's source, so a value or binding set later
            // from XAML still replaces it.
            SetCurrentValue(ItemsProperty, new ObservableCollection<BRASATECTreeViewItem>());
        }

        private void SSIEnhancedTreeView_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            RunLoadMethod();
        }

        private void RunLoadMethod()
        {
            var template = base.Template;
            // Before a template is applied there is nothing to search, so the method returns
            // without touching the items.
            if (template is null) return;

            // FindName searches this control's applied template. A template without PART_Grid
            // leaves Grid null, and then nothing is copied.
            Grid = (ItemsControl)template.FindName("PART_Grid", this);

            if (Grid is null) return;

            if (Items != null && Items.Count > 0)
            {
                foreach (var element in Items)
                {
                    var index = Items.IndexOf(element);
                    // The Contains check stops a repeated Loaded event from adding the same item
                    // to the grid twice.
                    if (!Grid.Items.Contains(element))
                    {
                        Grid.Items.Add(element);
                    }
                    // NaN is WPF's Auto height, so each item is sized to its content.
                    element.Height = double.NaN;
                }
            }
        }

        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Style keys are built from the runtime type name. For this class they are
            // SSIEnhancedTreeView.Light, .Dark and .Black, and a subclass looks up keys under its
            // own name.
            var lightTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var control = sender as SSIEnhancedTreeView;
            // Classic, Light, OSDefault and OSDefaultDark all use the Light style. A missing
            // resource, or a theme with no branch such as Office, leaves Style unchanged.
            if (control.Theme == Theme_e.Classic || control.Theme == Theme_e.Light)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
            else if (control.Theme == Theme_e.Dark)
            {
                if (darkTheme != null)
                {
                    control.Style = darkTheme;
                }
            }
            else if (control.Theme == Theme_e.Black)
            {
                if (blackTheme != null)
                {
                    control.Style = blackTheme;
                }
            }
            else if (control.Theme == Theme_e.OSDefault || control.Theme == Theme_e.OSDefaultDark)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
            // The items are re-themed on every Theme change, whether or not a style was found.
            RefreshChildren(control, control.Theme);
        }

        private static void RefreshChildren(SSIEnhancedTreeView sourceControl, Theme_e theme)
        {
            var items = sourceControl.Items;
            if (items != null)
            {
                // Every item must implement ISSIControl, because this cast throws for one that
                // does not.
                foreach (var control in items)
                {
                    ((ISSIControl)control).Theme = theme;
                    // Only items whose margin passes IsDefault take the tree's ContentMargin;
                    // margins set on an item are kept.
                    if (control.ContentMargin.IsDefault())
                    {
                        control.ContentMargin = sourceControl.ContentMargin;
                    }
                }
            }
        }
    }
}
