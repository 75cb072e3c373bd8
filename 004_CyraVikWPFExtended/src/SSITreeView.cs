/*
 * Gives a WPF TreeView the Office-derived theme and passes that theme, along with a fallback
 * content margin, to every BRASATECTreeViewItem in its visual tree. OnInitialized picks the theme
 * from the Office version and loads a control template by type name. Changing Theme swaps the
 * control's own Style through OnThemePropertyChanged and then calls RefreshChildren, which finds
 * the item containers with a breadth-first visual search. The Loaded handler calls RefreshChildren
 * again. When VerticallyDistributeHeadersEvenly is true at initialization, size and visibility
 * changes are routed to HandleSSiTreeViewSizeChanged.
 */
namespace CyraVik.WPF.Extended {
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using CyraVik.WPF.Core;
    using CyraVik.WPF.Extended.Office;
    using CyraVik.WPF.Extensions;

    public class SSITreeView : TreeView, ISSIControl {

        /// <summary>
        /// Public list of item containers that HandleSSiTreeViewSizeChanged reads when it is not
        /// called because of a visibility change.
        /// </summary>
        public List<BRASATECTreeViewItem> VisibleTreeViewItems = new List<BRASATECTreeViewItem>();

        public bool Windows11Style {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        public static readonly DependencyProperty Windows11StyleProperty =
                DependencyProperty.Register("Windows11Style", typeof(bool),
                    typeof(SSITreeView), new PropertyMetadata(true));

        public Thickness ContentMargin {
            get { return (Thickness)GetValue(ContentMarginProperty); }
            set { SetValue(ContentMarginProperty, value); }
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register("Theme", typeof(Theme_e),
                typeof(SSITreeView),
                new PropertyMetadata(default(Theme_e),
                    new PropertyChangedCallback(OnThemePropertyChanged)));

        public static readonly DependencyProperty VerticallyDistributeHeadersEvenlyProperty =
            DependencyProperty.Register("VerticallyDistributeHeadersEvenly", typeof(bool),
                typeof(SSITreeView), new PropertyMetadata(false));

        public static readonly DependencyProperty ContentMarginProperty =
            DependencyProperty.Register("ContentMargin", typeof(Thickness),
                typeof(SSITreeView), new PropertyMetadata(new Thickness()));

        public Theme_e Theme {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        public bool VerticallyDistributeHeadersEvenly {
            get { return (bool)GetValue(VerticallyDistributeHeadersEvenlyProperty); }
            set { SetValue(VerticallyDistributeHeadersEvenlyProperty, value); }
        }

        private static void OnIdentationPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e) {
            var baseControl = sender as SSITreeView;
            RefreshChildren(sender as SSITreeView, baseControl.Theme);
        }

        private void OnSSITreeViewSizeChanged(object sender, SizeChangedEventArgs e) {
            // Changes to width alone are ignored, so only a new height reaches the size handler.
            if (e.HeightChanged == false) {
                return;
            }

            HandleSSiTreeViewSizeChanged(sender as SSITreeView);
        }

        protected override void OnInitialized(EventArgs e) {

            // In the designer the default TreeView style is applied and base.OnInitialized is
            // skipped, so no theme, template or event wiring happens there.
            if (DesignerProperties.GetIsInDesignMode(this)) {
                this.Style = (Style)Application.Current.TryFindResource(typeof(System.Windows.Controls.TreeView));
            }
            else {
                base.OnInitialized(e);
                var officeTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
                // A DependencyProperty fires its changed callback only when the value really
                // changes, so when Theme already matches, children are refreshed here directly;
                // otherwise assigning Theme runs OnThemePropertyChanged, which does the refresh
                // itself.
                if (this.Theme == officeTheme) {
                    if (this.Items != null && this.Items.Count > 0) {
                        RefreshChildren(this, this.Theme);
                    }
                }
                else {
                    this.Theme = officeTheme;
                }

                // The template resource key is the runtime type name plus "ControlTemplate", e.g.
                // "SSITreeViewControlTemplate", so a subclass looks up its own key.
                var controlTemplate = Application.Current.TryFindResource(this.GetType().Name + "ControlTemplate") as ControlTemplate;
                this.Template = controlTemplate;

                // The flag is read only once, here; setting it to true after initialization does
                // not attach these handlers.
                if (this.VerticallyDistributeHeadersEvenly == true) {
                    this.SizeChanged += OnSSITreeViewSizeChanged;
                    this.IsVisibleChanged += SSITreeView_IsVisibleChanged; ;

                    HandleSSiTreeViewSizeChanged(this, false);
                }

                this.Loaded += this.SSITreeView_Loaded;
            }
        }

        /// <summary>
        /// By Loaded the template and item containers have been generated, so the visual search in
        /// RefreshChildren can find items that did not exist during OnInitialized.
        /// </summary>
        private void SSITreeView_Loaded(object sender, RoutedEventArgs e) {
            if (DesignerProperties.GetIsInDesignMode(this)) {
                return;
            }

            RefreshChildren(this, this.Theme);
        }

        /// <summary>
        /// Passes true so the handler builds its list from Items instead of from
        /// VisibleTreeViewItems.
        /// </summary>
        private void SSITreeView_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e) {

            if (this.VerticallyDistributeHeadersEvenly == true) {
                HandleSSiTreeViewSizeChanged(this, true);
            }
        }

        /// <summary>
        /// Starts from VisibleTreeViewItems and, for a visibility change, replaces that with the
        /// containers taken from Items; nothing runs in design mode.
        /// </summary>
        public static void HandleSSiTreeViewSizeChanged(SSITreeView baseControl, bool ComingFromVisibilityChange = false) {
            if (DesignerProperties.GetIsInDesignMode(baseControl)) {
                return;
            }

            var treeViewItemsCount = baseControl.VisibleTreeViewItems.Count;

            List<BRASATECTreeViewItem> tempList = baseControl.VisibleTreeViewItems;

            if (ComingFromVisibilityChange) {
                var temp = baseControl.Items.Count;
                tempList = (baseControl.Items.OfType<BRASATECTreeViewItem>()).ToList();

                // When Items holds plain data objects rather than containers, e.g. three bound
                // records, OfType yields nothing, so each record is wrapped in a new
                // BRASATECTreeViewItem whose DataContext is that record.
                if (tempList.Count == 0 && baseControl.Items.Count > 0) {
                    foreach (var child in baseControl.Items) {
                        var tempSSITreeViewItem = new BRASATECTreeViewItem();
                        tempSSITreeViewItem.DataContext = child;
                        tempList.Add(tempSSITreeViewItem);
                    }
                }
            }
        }

        /// <summary>
        /// Style keys come from the runtime type name plus ".Light", ".Dark" or ".Black".
        /// OfficeLight, OfficeColourful, OfficeDarkGray and OfficeLightGray all use the light
        /// style. A missing resource, or any other theme, leaves the current Style as it is.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e) {
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            var baseControl = sender as SSITreeView;
            if (baseControl.Theme == Theme_e.OfficeLight || baseControl.Theme == Theme_e.OfficeColourful) {
                if (lightStyle != null) {
                    baseControl.Style = lightStyle;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Dark) {
                if (darkStyle != null) {
                    baseControl.Style = darkStyle;
                }
            }
            else if (baseControl.Theme == Theme_e.Office2013Black) {
                if (blackStyle != null) {
                    baseControl.Style = blackStyle;
                }
            }
            else if (baseControl.Theme == Theme_e.OfficeDarkGray || baseControl.Theme == Theme_e.OfficeLightGray) {
                if (lightStyle != null) {
                    baseControl.Style = lightStyle;
                }
            }


            // After the control's own style is set, the new theme is passed down to the item
            // containers, but only if there are items.
            if (baseControl.Items != null && baseControl.Items.Count > 0) {
                RefreshChildren(baseControl, baseControl.Theme);
            }
        }

        /// <summary>
        /// Breadth-first search of the visual tree that yields every descendant of type T level by
        /// level, not including the parent itself. Because this is an iterator, the null check and
        /// the walk run only when the result is first enumerated.
        /// </summary>
        public static IEnumerable<T> FindVisualChildren<T>(DependencyObject parent) where T : DependencyObject {

            if (parent == null) {
                throw new ArgumentNullException("parent");
            }

            var queue = new Queue<DependencyObject>(new DependencyObject[] { parent });
            while (queue.Any()) {
                var reference = queue.Dequeue();
                int count = VisualTreeHelper.GetChildrenCount(reference);

                for (int i = 0; i < count; i++) {
                    DependencyObject child = VisualTreeHelper.GetChild(reference, i);
                    var childType = child as T;
                    if (childType != null) {
                        yield return childType;
                    }

                    // Every child is queued, matches included, so items nested inside a matching
                    // item are found too.
                    queue.Enqueue(child);
                }
            }
        }

        /// <summary>
        /// Sets each container's Theme through ISSIControl and gives it the tree's ContentMargin
        /// when its own margin passes IsDefault. Any exception ends the loop silently, and
        /// containers handled before it keep their new values.
        /// </summary>
        public static void RefreshChildren(SSITreeView sourceControl, Theme_e theme) {
            try {
                // The search result is copied into a list before any container is changed, so the
                // visual walk is finished before theming begins.
                var list = (FindVisualChildren<BRASATECTreeViewItem>(sourceControl)).ToList();


                if (list != null) {
                    foreach (var child in list) {
                        ((ISSIControl)child).Theme = theme;
                        if (child.ContentMargin.IsDefault()) {
                            child.ContentMargin = sourceControl.ContentMargin;
                        }
                    }
                }
            }
            catch (Exception) {
            }
        }

        /// <summary>
        /// Depth-first, pre-order walk over the logical Items, calling action on a parent before
        /// its children. A branch stops at any element that is not a BRASATECTreeViewItem, such as
        /// a bound data object, and neither the action nor recursion runs for it.
        /// </summary>
        public static void Traverse(object item, Action<BRASATECTreeViewItem> action) {
            if (item is BRASATECTreeViewItem container) {
                action?.Invoke(container);
                var items = container.Items;
                if (items != null) {
                    foreach (var child in items) {
                        Traverse(child, action);
                    }
                }
            }
        }


    }
}
