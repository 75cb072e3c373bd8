/*
 * Builds a list whose columns come from the first item's KeyValuePairs. It sets each model's
 * IsVisible flag from a text filter, applies theme styles found in application resources, and
 * publishes the current selection as a quoted string. Column building only happens when
 * ItemsSource is an ObservableCollection of ISSIListViewItemsSourceModel. OnItemsSourceChanged
 * then ties every collection change to Refresh, which rebuilds the GridView. Changing Filter
 * reruns RefreshItemsVisibility. Changing Theme rebuilds the columns and then swaps the control
 * Style. The SelectionChanged handler hooked in OnInitialized rewrites SelectedFileNames, using
 * SelectedFileColumnName to pick each item's name.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    public partial class SSIListView : ListView, ISSIControl
    {
        public SSIListView()
        {
            InitializeComponent();
        }
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIListView), new PropertyMetadata(defaultValue: true));
        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        /// <summary>
        /// Walks any ItemsSource, not only the ObservableCollection that Refresh needs, and sets
        /// IsVisible on each item that implements the model interface. Other items are left
        /// untouched. The match is a case-insensitive substring search on the model's ToString()
        /// text.
        /// </summary>
        public void RefreshItemsVisibility()
        {
            if (ItemsSource != null)
            {
                foreach (var item in ItemsSource)
                {
                    if (item is BRASATECListViewNS.Models.ISSIListViewItemsSourceModel model)
                    {
                        // A null or whitespace Filter becomes string.Empty, and IndexOf of an
                        // empty string returns 0, so every model turns visible. With Filter "rep",
                        // the text "Report.pdf" gives index 0 and is shown, while "data.csv" gives
                        // -1 and is hidden.
                        if (model.ToString().IndexOf(string.IsNullOrWhiteSpace(Filter) ? string.Empty : Filter, StringComparison.OrdinalIgnoreCase) >= 0)
                        {
                            model.IsVisible = true;
                        }
                        else
                        {
                            model.IsVisible = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Column key handed to GetName2 when SelectedFileNames is built. It is read only inside
        /// the selection handler, so changing it does not rewrite the current string until the
        /// selection changes again.
        /// </summary>
        public string SelectedFileColumnName
        {

            get { return (string)GetValue(SelectedFileColumnNameProperty); }
            set { SetValue(SelectedFileColumnNameProperty, value); }
        }
        public static readonly DependencyProperty SelectedFileColumnNameProperty =
            DependencyProperty.Register("SelectedFileColumnName", typeof(string), typeof(SSIListView), new PropertyMetadata(string.Empty));

        public string Filter
        {

            get { return (string)GetValue(FilterProperty); }
            set { SetValue(FilterProperty, value); }
        }
        public static readonly DependencyProperty FilterProperty =
            DependencyProperty.Register("Filter", typeof(string), typeof(SSIListView), new PropertyMetadata(string.Empty, OnFilterChanged));

        private static void OnFilterChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            (d as SSIListView).RefreshItemsVisibility();
        }

        protected override void OnItemsSourceChanged(IEnumerable oldValue, IEnumerable newValue)
        {
            base.OnItemsSourceChanged(oldValue, newValue);
            // The pattern needs this exact generic type. Generic classes are invariant, so a List,
            // or an ObservableCollection of a concrete model class, does not match and no columns
            // are built.
            if (newValue is ObservableCollection<BRASATECListViewNS.Models.ISSIListViewItemsSourceModel> store)
            {
                // Every add, remove or reset rebuilds the whole GridView from scratch.
                store.CollectionChanged += (sender, ee) =>
                {
                    Refresh();
                };
                // Builds the columns for the items already present.
                Refresh();
            }
        }

        public bool IsIdle
        {

            get { return (bool)GetValue(IsIdleProperty); }
            set { SetValue(IsIdleProperty, value); }
        }
        public static readonly DependencyProperty IsIdleProperty =
            DependencyProperty.Register("IsIdle", typeof(bool), typeof(SSIListView), new PropertyMetadata(true));

        public Theme_e Theme
        {

            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }
        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIListView), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        /// <summary>
        /// Always installs a fresh GridView before checking for items. An empty collection
        /// therefore leaves a view with no columns, not even the thumbnail column. Headers come
        /// from the first item only.
        /// </summary>
        public void Refresh()
        {
            if (!(ItemsSource is ObservableCollection<BRASATECListViewNS.Models.ISSIListViewItemsSourceModel> store))
            {
                return;
            }
            GridView listViewGridView = new GridView();
            this.View = listViewGridView;
            var sampleModel = store.FirstOrDefault();
            if (sampleModel == null)
            {
                return;
            }
            // Bindings use positions, so every item's KeyValuePairs must list the columns in the
            // same order as the first item's.
            var columns = sampleModel.KeyValuePairs.Select(x => x.Column).ToArray();
            Binding columnBnd = new Binding();
            columnBnd.Path = new PropertyPath("Icon");

            // The first column has no header and renders through the SSIListViewThumbnailTemplate
            // resource. If that key is missing, the template is null.
            var thumbColumn = new GridViewColumn { Header = string.Empty };
            thumbColumn.CellTemplate = Application.Current.TryFindResource("SSIListViewThumbnailTemplate") as DataTemplate;

            listViewGridView.Columns.Add(thumbColumn);
            foreach (var column in columns)
            {
                // Array.IndexOf returns the first match. With columns ["Name","Size","Name"], the
                // third column also binds to KeyValuePairs[0], so it repeats the first column's
                // values.
                int index = Array.IndexOf(columns, column);
                columnBnd = new Binding();
                // For index 1 this gives the path "KeyValuePairs[1].Value".
                columnBnd.Path = new PropertyPath($"KeyValuePairs[{index}].Value");

                GridViewColumn gvc = new GridViewColumn
                {
                    Header = column,
                    DisplayMemberBinding = columnBnd
                };
                listViewGridView.Columns.Add(gvc);
            }
            if (this.View is GridView gView)
            {
                Style columnHeaderStyle = null;

                // Picks the header style that matches the Theme. A missing resource, or a Theme
                // value not listed here, leaves the new GridView's default headers.
                switch (Theme)
                {
                    case Theme_e.Windows11:
                    case Theme_e.Windows11Light:
                    case Theme_e.Dynamic:
                        columnHeaderStyle = Application.Current.TryFindResource("SSIListViewColumnHeader.Light") as Style;
                        if (columnHeaderStyle != null)
                        {
                            gView.ColumnHeaderContainerStyle = columnHeaderStyle;
                        }
                        break;
                    case Theme_e.VisualStudio:
                    case Theme_e.Windows11Dark:
                        columnHeaderStyle = Application.Current.TryFindResource("SSIListViewColumnHeader.Dark") as Style;
                        if (columnHeaderStyle != null)
                        {
                            gView.ColumnHeaderContainerStyle = columnHeaderStyle;
                        }
                        break;
                    case Theme_e.Black:
                        columnHeaderStyle = Application.Current.TryFindResource("SSIListViewColumnHeader.Black") as Style;
                        if (columnHeaderStyle != null)
                        {
                            gView.ColumnHeaderContainerStyle = columnHeaderStyle;
                        }
                        break;
                }
            }
        }
        /// <summary>
        /// Resource keys use the runtime type name, for example "SSIListView.Dark", so a derived
        /// class looks up its own keys. Refresh runs first so the rebuilt headers use the new
        /// theme. The control Style changes only when the matching resource exists.
        /// </summary>
        private static void OnThemePropertyChanged(
          DependencyObject sender,
          DependencyPropertyChangedEventArgs e)
        {
            var lightStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Light") as Style);
            var darkStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Dark") as Style);
            var blackStyle = (Application.Current.TryFindResource($"{sender.GetType().Name}.Black") as Style);

            SSIListView control = sender as SSIListView;

            control.Refresh();

            switch (control.Theme)
            {
                case Theme_e.Windows11:
                case Theme_e.Windows11Light:
                case Theme_e.Dynamic:
                    if (lightStyle != null)
                    {
                        control.Style = lightStyle;
                    }
                    break;
                case Theme_e.VisualStudio:
                case Theme_e.Windows11Dark:
                    if (darkStyle != null)
                    {
                        control.Style = darkStyle;
                    }
                    break;
                case Theme_e.Black:
                    if (blackStyle != null)
                    {
                        control.Style = blackStyle;
                    }
                    break;
            }
        }
        protected override DependencyObject GetContainerForItemOverride()
        {
            // Each row is hosted in a BRASATECListViewItem instead of the default ListViewItem.
            return new BRASATECListViewItem();
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            // Subscribed once, at initialization, so SelectedFileNames tracks selection for the
            // control's whole lifetime.
            this.SelectionChanged += SSIListView_SelectionChanged;
        }

        public string SelectedFileNames
        {

            get { return (string)GetValue(SelectedFileNamesProperty); }
            set { SetValue(SelectedFileNamesProperty, value); }
        }
        public static readonly DependencyProperty SelectedFileNamesProperty =
            DependencyProperty.Register("SelectedFileNames", typeof(string), typeof(SSIListView), new PropertyMetadata(string.Empty, OnSelectedTextChanged));

        private static void OnSelectedTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }
        /// <summary>
        /// Starts from SelectedItems, which already reflects this change, then removes and appends
        /// using RemovedItems and AddedItems. Those casts succeed only when the lists are arrays of
        /// the model interface; otherwise they are null and skipped.
        /// </summary>
        private void SSIListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SSIListView list = sender as SSIListView;
            var removed = e.RemovedItems as BRASATECListViewNS.Models.ISSIListViewItemsSourceModel[];
            var items = e.AddedItems as BRASATECListViewNS.Models.ISSIListViewItemsSourceModel[];
            List<BRASATECListViewNS.Models.ISSIListViewItemsSourceModel> newlist = list.SelectedItems.OfType<BRASATECListViewNS.Models.ISSIListViewItemsSourceModel>().ToList();
            if (removed != null)
            {
                foreach (BRASATECListViewNS.Models.ISSIListViewItemsSourceModel item in removed)
                {
                    newlist.Remove(item);
                }
            }
            if (items != null)
            {
                foreach (BRASATECListViewNS.Models.ISSIListViewItemsSourceModel item in items)
                {
                    newlist.Add(item);
                }
            }
            string col = SelectedFileColumnName;
            // Each name is wrapped in double quotes and joined with spaces. For example,
            // report.pdf and data.csv give "report.pdf" "data.csv". An empty selection gives an
            // empty string.
            list.SelectedFileNames = string.Join(" ", newlist.Select(x => $"\"{x.GetName2(col)}\""));
        }
    }
}
