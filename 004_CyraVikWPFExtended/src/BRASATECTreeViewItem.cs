/*
 * Extends a WPF tree view item with themed styles, header font and colour settings, a margin for
 * child items, and extra content appended to its items. A Theme change swaps in an application
 * style found by type name, pushes the theme into child objects through reflection, and records a
 * normal header brush. Expand, collapse, load, layout and header changes then switch the header
 * between an accent brush and that recorded brush when ApplyHeaderAccentColorWhenExpanded is set.
 * Initialization applies the header font size and weight and the first child's margin. When the
 * direct parent is an SSITreeView with VerticallyDistributeHeadersEvenly set, size, collapse and
 * visibility events keep that parent's visible-item list and layout up to date.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using CyraVik.WPF.Core;

namespace CyraVik.WPF.Extended
{
	public class BRASATECTreeViewItem : TreeViewItem, ISSIControl
	{
		/// <summary>
		/// The constructor assigns this to HeaderFontSize, so it replaces the registered null
		/// default for every instance.
		/// </summary>
		private const int FONTSIZEDEFAULTVALUE = 14;
		public bool Windows11Style
		{
			get { return (bool)GetValue(Windows11StyleProperty); }
			set { SetValue(Windows11StyleProperty, value); }
		}

		public Thickness ContentMargin
		{
			get { return (Thickness)GetValue(ContentMarginProperty); }
			set { SetValue(ContentMarginProperty, value); }
		}

		/// <summary>
		/// Copies the new ContentMargin onto the first item if it is a FrameworkElement, and hooks
		/// Control_Expanded so that every item gets the margin on expand. The handler is static, so
		/// removing it before adding it keeps exactly one subscription however often the margin
		/// changes.
		/// </summary>
		private static void OnContentMarginPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			var item = d as BRASATECTreeViewItem;
			item.Expanded -= Control_Expanded;
			item.Expanded += Control_Expanded;
			if (item != null)
			{
				// With no items there is nothing to give a margin to, but the Expanded hook above
				// is already in place for items added later.
				if (item.Items.Count == 0)
				{
					return;
				}
				FrameworkElement firstChild = item.Items[0] as FrameworkElement;
				if (firstChild != null)
					firstChild.Margin = item.ContentMargin;
			}
		}

		private static void Control_Collapsed(object sender, RoutedEventArgs e)
		{
			RemoveAccentColorTFromHeader(sender as BRASATECTreeViewItem);
		}

		/// <summary>
		/// On expand, every item that is a FrameworkElement gets ContentMargin, and every
		/// ISSIControl item is set to Windows11Style true, whatever this item's own Windows11Style
		/// is.
		/// </summary>
		private static void Control_Expanded(object sender, RoutedEventArgs e)
		{
			var item = sender as BRASATECTreeViewItem;
			if (item != null)
			{
				if (item.Items.Count == 0)
				{
					return;
				}
				foreach (var child in item.Items)
				{
					var frameworkElement = child as FrameworkElement;
					var control = frameworkElement as ISSIControl;
					if (control != null)
					{					
						control.Windows11Style = true;
					}
					if (frameworkElement != null) frameworkElement.Margin = item.ContentMargin;
				}                
			}
		}

		public bool ApplyHeaderAccentColorWhenExpanded
		{
			get => (bool)GetValue(ApplyHeaderAccentColorWhenExpandedProperty);
			set => SetValue(ApplyHeaderAccentColorWhenExpandedProperty, value);
		}
		public Brush InternalHeaderForeground
		{
			get => (Brush)GetValue(InternalHeaderForegroundProperty);
			set => SetValue(InternalHeaderForegroundProperty, value);
		}
		/// <summary>
		/// Depth-first search in visual-tree order that tests each child before its descendants and
		/// returns the first match. For a header, an outer ContentPresenter is found before any
		/// nested one. Returns null when nothing matches, for example before the template is
		/// applied.
		/// </summary>
		public static T FindVisualChild<T>(DependencyObject parent) where T : DependencyObject
		{
			int count = VisualTreeHelper.GetChildrenCount(parent);
			for (int i = 0; i < count; i++)
			{
				var child = VisualTreeHelper.GetChild(parent, i);
				T result = child as T;
				if (result != null)
				{
					return result;
				}
				else
				{
					T foundChild = FindVisualChild<T>(child);
					if (foundChild != null)
					{
						return foundChild;
					}
				}
			}

			return default(T);
		}
		/// <summary>
		/// Last ActualHeight recorded by the size handler before load. An ActualHeight is never
		/// negative, so -1 can never equal it and the first size change always counts.
		/// </summary>
		public double LoadedHeight = -1;

		public bool CanExpand
		{
			get { return (bool)GetValue(CanExpandProperty); }
			set { SetValue(CanExpandProperty, value); }
		}

		public double? HeaderFontSize
		{
			get { return (double?)GetValue(HeaderFontSizeProperty); }
			set { SetValue(HeaderFontSizeProperty, value); }
		}

		public FontWeight HeaderFontWeight
		{
			get { return (FontWeight)GetValue(HeaderFontWeightProperty); }
			set { SetValue(HeaderFontWeightProperty, value); }
		}

		public Theme_e Theme
		{
			get { return (Theme_e)GetValue(ThemeProperty); }
			set { SetValue(ThemeProperty, value); }
		}

		/// <summary>
		/// Header colour handlers are attached for every item; the SSITreeView handlers are added
		/// later in OnInitialized, and only when the parent asks for them.
		/// </summary>
		public BRASATECTreeViewItem()
		{
			HeaderFontSize = FONTSIZEDEFAULTVALUE;
			Initialized += OnBRASATECGenericTreeViewItemInitialized;
			Expanded += HandleHeaderAccentColorWhenExpanded;
			Collapsed += HandleHeaderAccentColorWhenCollapsed;
			Loaded += BRASATECTreeViewItem_Loaded;
			LayoutUpdated += BRASATECTreeViewItem_LayoutUpdated;            
		}

		/// <summary>
		/// Reapplies the header colour after each layout pass, so a TextBlock that the template
		/// creates or replaces later still gets the colour for the current IsExpanded state.
		/// </summary>
		private void BRASATECTreeViewItem_LayoutUpdated(object sender, EventArgs e)
		{
			RefreshHeaderAccentColor();
		}

		/// <summary>
		/// Shared by the load, layout and header-change paths; it picks apply or remove from the
		/// current IsExpanded value.
		/// </summary>
		private void RefreshHeaderAccentColor()
		{
			if (IsExpanded)
			{
				HandleHeaderAccentColorWhenExpanded(this, null);
			}
			else
			{
				HandleHeaderAccentColorWhenCollapsed(this, null);
			}
		}

		private void BRASATECTreeViewItem_Loaded(object sender, RoutedEventArgs e)
		{
			RefreshHeaderAccentColor();
		}

		/// <summary>
		/// New header content gets the colour for the current state at once, rather than at the
		/// next expand or collapse.
		/// </summary>
		protected override void OnHeaderChanged(object oldHeader, object newHeader)
		{
			base.OnHeaderChanged(oldHeader, newHeader);
			if (IsExpanded)
			{
				HandleHeaderAccentColorWhenExpanded(this, null);
			}
			else
			{
				HandleHeaderAccentColorWhenCollapsed(this, null);
			}
		}
		private void HandleHeaderAccentColorWhenExpanded(object sender, RoutedEventArgs e)
		{
			ApplyAccentColorToHeader(sender as BRASATECTreeViewItem);
		}

		private void HandleHeaderAccentColorWhenCollapsed(object sender, RoutedEventArgs e)
		{
			RemoveAccentColorTFromHeader(sender as BRASATECTreeViewItem);
		}

		/// <summary>
		/// Sets the header foreground to the application resource TreeViewHeaderExpandedColor,
		/// which is null if the resource is absent. A string header has no element of its own, so
		/// the TextBlock generated by the template's ContentPresenter is found in the visual tree.
		/// Otherwise the header itself is coloured if it is a TextBlock or a Control; other
		/// headers, such as a Panel, are left as they are. Nothing happens unless
		/// ApplyHeaderAccentColorWhenExpanded is true.
		/// </summary>
		private static void ApplyAccentColorToHeader(BRASATECTreeViewItem control)
		{
			if (!(control.ApplyHeaderAccentColorWhenExpanded)) return;
			if (control.Header != null)
			{
				if (control.Header is string)
				{
					// If the template is not applied yet this search finds nothing, and a string
					// matches none of the later checks, so the colour waits for a later Loaded or
					// LayoutUpdated call.
					var contentPresenter = FindVisualChild<ContentPresenter>(control);
					if (contentPresenter != null)
					{
						var textBlock = FindVisualChild<TextBlock>(contentPresenter);
						if (textBlock != null)
						{
							textBlock.Foreground = Application.Current.TryFindResource("TreeViewHeaderExpandedColor") as Brush;

							return;
						}
					}
				}
				var textBlock1 = (control.Header as TextBlock);
				if (textBlock1 != null)
				{
					textBlock1.Foreground = Application.Current.TryFindResource("TreeViewHeaderExpandedColor") as Brush;

					return;
				}
				var control1 = (control.Header as Control);
				if (control1 != null)
				{
					control1.Foreground = Application.Current.TryFindResource("TreeViewHeaderExpandedColor") as Brush;

					return;
				}
			}
		}
		/// <summary>
		/// Restores the header foreground to InternalHeaderForeground, locating the header element
		/// the same way as ApplyAccentColorToHeader. For Control and TextBlock headers the restore
		/// is skipped while InternalHeaderForeground still equals Brushes.Transparent, its default
		/// until the Theme callback stores a brush.
		/// </summary>
		private static void RemoveAccentColorTFromHeader(BRASATECTreeViewItem control)
		{
			if (!(control.ApplyHeaderAccentColorWhenExpanded)) return;
			if (control.Header != null)
			{
				if (control.Header is string)
				{
					var contentPresenter = FindVisualChild<ContentPresenter>(control);
					if (contentPresenter != null)
					{
						var textBlock = FindVisualChild<TextBlock>(contentPresenter);
						if (textBlock != null)
						{							
							textBlock.Foreground = control.InternalHeaderForeground;

							return;
						}
					}
				}

				var control1 = (control.Header as Control);
				if (control1 != null && control.InternalHeaderForeground != Brushes.Transparent)
				{
					
					control1.Foreground = control.InternalHeaderForeground;
					return;
				}
				var textBlock1 = (control.Header as TextBlock);
				if (textBlock1 != null && control.InternalHeaderForeground != Brushes.Transparent)
				{				
					textBlock1.Foreground = control.InternalHeaderForeground;
				}
			}
		}
		/// <summary>
		/// Pushes a theme and an enabled state into one object. Panels go through SetHeaderTheme,
		/// which calls back here for each child, so nested panels are reached at any depth. Other
		/// objects are handled by property name through reflection: a Theme property gets the
		/// theme, and a Foreground property gets a fixed brush only when disabled and is otherwise
		/// left alone. Only objects without a Foreground property fall back to Opacity, 1 when
		/// enabled and 0.3 when disabled.
		/// </summary>
		private static void HandleHeaderObject(object item, Theme_e theme, bool isEnabled)
		{
			var isPanelContainer = item as Panel;
			if (isPanelContainer != null)
			{
				SetHeaderTheme(isPanelContainer, theme, isEnabled);
			}
			else
			{
				List<PropertyInfo> PropertyInfos = new List<PropertyInfo>(item.GetType().GetProperties());
				if (PropertyInfos.Any(i => i.Name == "Theme"))
				{
					PropertyInfos.FirstOrDefault(i => i.Name == "Theme")
						.SetValue(item, theme);
				}
				if (PropertyInfos.Any(i => i.Name == "Foreground"))
				{
					if (!isEnabled)
					{
						PropertyInfos.FirstOrDefault(i => i.Name == "Foreground").SetValue(item,
							new SolidColorBrush(
								(Color)ColorConverter.ConvertFromString("#FF6D6D6D")
								));
					}
				}
				else
				{
					if (PropertyInfos.Any(i => i.Name == "Opacity"))
					{
						if (isEnabled)
						{
							PropertyInfos.FirstOrDefault(i => i.Name == "Opacity").SetValue(item, 1);
						}
						else
						{
							PropertyInfos.FirstOrDefault(i => i.Name == "Opacity").SetValue(item, 0.3);
						}
					}
				}
			}
		}
		private static void SetHeaderTheme(Panel container, Theme_e theme, bool isEnabled)
		{
			foreach (var item in container.Children)
			{
				HandleHeaderObject(item, theme, isEnabled);
			}
		}
		/// <summary>
		/// Collects every Control in the visual subtree, each parent before its descendants, and
		/// keeps descending below Controls as well.
		/// </summary>
		private static List<Control> AllChildren(DependencyObject parent)
		{
			var list = new List<Control>();
			for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
			{
				var child = VisualTreeHelper.GetChild(parent, i);
				if (child is Control)
				{
					list.Add(child as Control);
				}
				list.AddRange(AllChildren(child));
			}
			return list;
		}
		/// <summary>
		/// Header hit testing is on only while the pointer is over a BRASATECTextBlock marked as a
		/// hyperlink, so clicks elsewhere on the header fall through to the item. Any exception
		/// during the lookup is swallowed so mouse movement never throws.
		/// </summary>
		private void OnBRASATECAnimatedTreeViewItemMouseMove(object sender, MouseEventArgs e)
		{
			try
			{
				BRASATECTreeViewItem treeViewItem = sender as BRASATECTreeViewItem;

				// Looks up the template part named Header; a template without that part stops the
				// handler here.
				ContentPresenter header = treeViewItem.Template.FindName("Header", treeViewItem) as ContentPresenter;

				if (header == null) return;
				Point position = e.GetPosition(sender as UIElement);
				// The hit test starts at this item at the pointer position, so VisualHit is the
				// topmost visual under the pointer anywhere in the item, not only inside the
				// header.
				HitTestResult hit = VisualTreeHelper.HitTest(this, position);

				if (hit == null) return;

				BRASATECTextBlock textBlock = hit.VisualHit as BRASATECTextBlock;

				if (textBlock == null)
				{
					header.IsHitTestVisible = false;
					return;
				}

				header.IsHitTestVisible = textBlock?.IsHyperlink == true;
			}
			catch (Exception)
			{

			}
		}
		/// <summary>
		/// Attached only when the parent was an SSITreeView at initialization; asks that parent to
		/// recompute its layout after the item collapses.
		/// </summary>
		private void OnBRASATECGenericTreeViewItemCollapsed(object sender, RoutedEventArgs e)
		{
			SSITreeView.HandleSSiTreeViewSizeChanged((sender as BRASATECTreeViewItem).Parent as SSITreeView, false);
		}
		/// <summary>
		/// Raised from inside base.OnInitialized. String headers are skipped because there is no
		/// element to set fonts on. For a Panel header each direct child is set, but not the panel
		/// itself or deeper levels, and any other header is set directly. Size and weight go
		/// through reflection, so header objects without those properties stay unchanged.
		/// </summary>
		private void OnBRASATECGenericTreeViewItemInitialized(object sender, EventArgs e)
		{
			var item = sender as BRASATECTreeViewItem;
			var header = item.Header;
			if (header == null)
				return;
			if (header is string)
				return;
			if (header is Panel)
			{
				foreach (var stackItem in (header as Panel).Children)
				{
					SetControlFontSize(stackItem, item.HeaderFontSize);
					SetControlFontWeight(stackItem, item.HeaderFontWeight);
				}
			}
			else
			{
				SetControlFontSize(header, item.HeaderFontSize);
				SetControlFontWeight(header, item.HeaderFontWeight);
			}
			FrameworkElement firstChild = null;
			if (item.Items.Count > 0)
			{
				firstChild = item.Items[0] as FrameworkElement;
			}
			if (firstChild != null)
				firstChild.Margin = item.ContentMargin;

			item.SizeChanged -= OnBRASATECGenericTreeViewItemSizeChanged;
		}
	
		/// <summary>
		/// Once loaded, the item stops reacting to size changes, so only heights measured before
		/// Loaded reach the parent.
		/// </summary>
		private void OnBRASATECGenericTreeViewItemLoaded(object sender, RoutedEventArgs e)
		{
			(sender as BRASATECTreeViewItem).SizeChanged -= OnBRASATECGenericTreeViewItemSizeChanged;
		}
		/// <summary>
		/// Reports a height change only before load, records it in LoadedHeight and then
		/// unsubscribes, so this handler reports at most once per item. Example: a first
		/// SizeChanged with ActualHeight 24 before load differs from -1, so 24 is stored and the
		/// parent recomputes.
		/// </summary>
		private void OnBRASATECGenericTreeViewItemSizeChanged(object sender, SizeChangedEventArgs e)
		{
			var item = sender as BRASATECTreeViewItem;
			if (!item.IsLoaded && item.LoadedHeight != item.ActualHeight)
			{
				item.LoadedHeight = item.ActualHeight;
				SSITreeView.HandleSSiTreeViewSizeChanged((sender as BRASATECTreeViewItem).Parent as SSITreeView, false);
				item.SizeChanged -= OnBRASATECGenericTreeViewItemSizeChanged;
			}
		}

		/// <summary>
		/// Keeps the parent's VisibleTreeViewItems in step with IsVisible, adding the item when it
		/// becomes visible and removing it when hidden, then asks the parent to recompute. Items
		/// whose Parent is not an SSITreeView are ignored.
		/// </summary>
		private void OnBRASATECTreeViewItemIsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
		{
			var item = sender as BRASATECTreeViewItem;
			var parent = item.Parent as SSITreeView;
			if (parent == null)
				return;
			if ((bool)e.NewValue)
			{
				parent.VisibleTreeViewItems.Add(item);
			}
			else
			{
				parent.VisibleTreeViewItems.Remove(item);
			}
			SSITreeView.HandleSSiTreeViewSizeChanged(parent, false);
		}

		/// <summary>
		/// This method uses reflection to set the control's font size
		/// </summary>
		/// <param name="control"></param>
		/// <param name="fontSize"></param>
		private void SetControlFontSize(object control, double? fontSize)
		{
			// A double? that has a value is boxed as a plain double, so it fits a double FontSize
			// property.
			List<PropertyInfo> PropertyInfos = new List<PropertyInfo>(control.GetType().GetProperties());
			if (PropertyInfos.Any(i => i.Name == "FontSize"))
			{
				PropertyInfos.FirstOrDefault(i => i.Name == "FontSize")
					.SetValue(control, fontSize);
			}
		}
		/// <summary>
		/// This method uses reflection to set the control's font weight
		/// </summary>
		/// <param name="control"></param>
		/// <param name="fontWeight"></param>
		private void SetControlFontWeight(object control, FontWeight fontWeight)
		{
			List<PropertyInfo> PropertyInfos = new List<PropertyInfo>(control.GetType().GetProperties());
			if (PropertyInfos.Any(i => i.Name == "FontWeight"))
			{
				PropertyInfos.FirstOrDefault(i => i.Name == "FontWeight")
					.SetValue(control, fontWeight);
			}
		}

		/// <summary>
		/// Parent is read once, at initialization; an item moved to another parent later keeps
		/// whatever handlers were attached here.
		/// </summary>
		protected override void OnInitialized(EventArgs e)
		{
			base.OnInitialized(e);
			MouseMove += OnBRASATECAnimatedTreeViewItemMouseMove;
			var parent = Parent as SSITreeView;
			if (parent == null) 
				return;
			if (!(parent.VerticallyDistributeHeadersEvenly))
				return;
			Collapsed += OnBRASATECGenericTreeViewItemCollapsed;
			// These four handlers are attached only when the direct parent is a BRASATECTreeView
			// with VerticallyDistributeHeadersEvenly set; items under any other parent never take
			// part in the even distribution.
			SizeChanged += OnBRASATECGenericTreeViewItemSizeChanged;
			Loaded += OnBRASATECGenericTreeViewItemLoaded;
			IsVisibleChanged += OnBRASATECTreeViewItemIsVisibleChanged;
		}
		#region Dependency Property Callbacks
		/// <summary>
		/// Picks a style by theme: AUTOMATIC and all three LIGHT values use the Light style, while
		/// DARK and BLACK use their own. A missing resource or any other theme value leaves the
		/// current Style. As a property-changed callback it does not run for the AUTOMATIC default,
		/// only when Theme is set to a different value.
		/// </summary>
		public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{	
			// Styles are looked up by runtime type name plus a suffix, for example
			// "BRASATECTreeViewItem.Dark", so a derived class needs its own styles under its own
			// name.
			var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
			var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
			var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

			var treeViewItem = sender as BRASATECTreeViewItem;
			if (treeViewItem.Theme == Theme_e.AUTOMATIC ||
				treeViewItem.Theme == Theme_e.LIGHT)
			{
				if (lightStyle != null)
				{
					treeViewItem.Style = lightStyle;
				}
			}
			else if (treeViewItem.Theme == Theme_e.DARK)
			{
				if (darkStyle != null)
				{
					treeViewItem.Style = darkStyle;
				}
			}
			else if (treeViewItem.Theme == Theme_e.BLACK)
			{
				if (blackStyle != null)
				{
					treeViewItem.Style = blackStyle;
				}
			}
			else if (treeViewItem.Theme == Theme_e.LIGHT_ViewScreenColors ||
					 treeViewItem.Theme == Theme_e.LIGHT_AccentColors)
			{
				if (lightStyle != null)
				{
					treeViewItem.Style = lightStyle;
				}
			}

			// Every logical child is also passed to HandleHeaderObject with this item's theme and
			// IsEnabled, and any ISSIControl child is switched to Windows11Style.
			foreach (var item in LogicalTreeHelper.GetChildren(treeViewItem))
			{
				var control = item as ISSIControl;
				if (control != null)
				{					
					control.Windows11Style = true;
				}

				HandleHeaderObject(item, treeViewItem.Theme, treeViewItem.IsEnabled);
			}

			// A throwaway BRASATECTextBlock with the same theme supplies the theme's normal text
			// brush. It is stored so that collapsing can restore the header colour after the
			// accent colour was applied.
			var sample = new BRASATECTextBlock()
			{
				Theme = treeViewItem.Theme
			};
			// Until this runs, InternalHeaderForeground keeps its Transparent default.
			treeViewItem.InternalHeaderForeground = sample.Foreground;
		}
		#endregion
		#region Dependency Properties

		/// <summary>
		/// Defaults to true, so items report Windows11Style unless it is turned off.
		/// </summary>
		public static readonly DependencyProperty Windows11StyleProperty =
			DependencyProperty.Register("Windows11Style", typeof(bool), typeof(BRASATECTreeViewItem), new PropertyMetadata(true));

		public static readonly DependencyProperty CanExpandProperty =
			DependencyProperty.Register("CanExpand", typeof(bool), typeof(BRASATECTreeViewItem), new PropertyMetadata(true));

		/// <summary>
		/// Registered with a null default; the constructor overrides it with 14.
		/// </summary>
		public static readonly DependencyProperty HeaderFontSizeProperty =
			DependencyProperty.Register("HeaderFontSize", typeof(double?), typeof(BRASATECTreeViewItem), new PropertyMetadata(default));

		/// <summary>
		/// Medium is the weight applied to header elements at initialization unless the property is
		/// set.
		/// </summary>
		public static readonly DependencyProperty HeaderFontWeightProperty =
			DependencyProperty.Register("HeaderFontWeight", typeof(FontWeight), typeof(BRASATECTreeViewItem), new PropertyMetadata(FontWeights.Medium));

		public static readonly DependencyProperty ThemeProperty =
			DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECTreeViewItem), new PropertyMetadata(Theme_e.AUTOMATIC, OnThemePropertyChanged));

		public static readonly DependencyProperty ContentMarginProperty =
			DependencyProperty.Register("ContentMargin", typeof(Thickness), typeof(BRASATECTreeViewItem), new PropertyMetadata(default(Thickness), OnContentMarginPropertyChanged));

		/// <summary>
		/// Defaults to false, so header accent colouring only happens when a caller turns it on.
		/// </summary>
		public static readonly DependencyProperty ApplyHeaderAccentColorWhenExpandedProperty =
			DependencyProperty.Register(
				"ApplyHeaderAccentColorWhenExpanded",
				typeof(bool),
				typeof(BRASATECTreeViewItem),
				new PropertyMetadata(false)
				);

		/// <summary>
		/// The Transparent default marks that no theme brush has been recorded yet, which the
		/// restore step checks for Control and TextBlock headers.
		/// </summary>
		public static readonly DependencyProperty InternalHeaderForegroundProperty =
			DependencyProperty.Register(
				"InternalHeaderForeground",
				typeof(Brush),
				typeof(BRASATECTreeViewItem),
				new PropertyMetadata(Brushes.Transparent)
				);

		public static readonly DependencyProperty ImageNameProperty =
			DependencyProperty.Register("ImageName", typeof(string), typeof(BRASATECTreeViewItem), new PropertyMetadata(null));

		/// <summary>
		/// Further content shown, like the item's own children, only while the item is expanded; it
		/// follows them as the last child.
		/// </summary>
		public static readonly DependencyProperty HiddenContentProperty =
			DependencyProperty.Register("HiddenContent", typeof(object), typeof(BRASATECTreeViewItem), new PropertyMetadata(null, (d, e) =>
			{
				// Removes the old value from Items and appends the new one after the existing
				// items; setting null only removes. Items added after HiddenContent is set go
				// after it.
				var item = (BRASATECTreeViewItem)d;
				if (e.OldValue != null)
					item.Items.Remove(e.OldValue);
				if (e.NewValue != null)
					item.Items.Add(e.NewValue);
			}));
		#endregion

		public string ImageName
		{
			get { return (string)GetValue(ImageNameProperty); }
			set { SetValue(ImageNameProperty, value); }
		}

		public object HiddenContent
		{
			get { return GetValue(HiddenContentProperty); }
			set { SetValue(HiddenContentProperty, value); }
		}
	}
}
