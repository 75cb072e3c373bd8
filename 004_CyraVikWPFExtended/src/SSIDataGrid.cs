using FontAwesome.WPF;
using Microsoft.Win32;
using Prism.Commands;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using CyraVik.WPF.Extended.SSIWaitIndicator;
using CyraVik.WPF.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using static CyraVik.WPF.Extended.BRASATECDataGridModels.ISSIHierarchicalItemExtension;

namespace CyraVik.WPF.Extended
{
    public class SSIDataGrid : DataGrid, ISSIControl
    {
        #region Variables

        /// <summary>
        /// Set from the parameter of OnFilterButtonClickedCommand; ApplyFilterCommand and
        /// ClearFilterCommand uncheck it when they finish, and both skip that step while it is
        /// null.
        /// </summary>
        private ToggleButton filterButton;
        private DelegateCommand<object> onFilterButtonClickedCommand;
        /// <summary>
        /// One Thickness per filler row, bound as ItemsSource of the template's Part_EmptyRows
        /// control. It stays null until HandleEmptyRows gets past its DisplayEmptyRows check, and
        /// OnRender keeps calling HandleEmptyRows for as long as it is null.
        /// </summary>
        public ObservableCollection<Thickness> EmptyRows;

        #endregion Variables

        public CornerRadius CornerRadius { get => (CornerRadius)GetValue(CornerRadiusProperty); set => SetValue(CornerRadiusProperty, value); }

        public static readonly DependencyProperty CornerRadiusProperty = DependencyProperty.Register("CornerRadius",
            typeof(CornerRadius), typeof(SSIDataGrid), new PropertyMetadata(default(CornerRadius)));

        /// <summary>
        /// Determines whether the designer gets the new Windows 11 style or if 
        /// the designer should work with the default classic style.
        /// </summary>
        public bool Windows11Style { get => (bool)GetValue(Windows11StyleProperty); set => SetValue(Windows11StyleProperty, value); }
        public static readonly DependencyProperty Windows11StyleProperty =
                  DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(true));

        /// <summary>
        /// Created on first read and cached, so every binding shares one command instance. The
        /// header template is expected to pass the filter ToggleButton as the parameter.
        /// </summary>
        public DelegateCommand<object> OnFilterButtonClickedCommand
        {
            get
            {
                return onFilterButtonClickedCommand ?? (onFilterButtonClickedCommand = new DelegateCommand<object>(ExecuteOnFilterButtonClickedCommandCommand));
            }
        }

        /// <summary>
        /// A null parameter keeps the previous button; a non-null parameter that is not a
        /// ToggleButton sets filterButton to null through the as cast.
        /// </summary>
        private void ExecuteOnFilterButtonClickedCommandCommand(object parameter)
        {
            if (parameter != null)
                filterButton = parameter as ToggleButton;
        }

        /// <summary>
        /// Defaults to true; ExecuteShowFiltertingPopUpCommand sets it to false each time it builds
        /// the popup list, once its null checks pass.
        /// </summary>
        public bool IsThereAFilter { get => (bool)GetValue(IsThereAFilterProperty); set => SetValue(IsThereAFilterProperty, value); }
        public static readonly DependencyProperty IsThereAFilterProperty =
                  DependencyProperty.Register("IsThereAFilter", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(true));

        /// <summary>
        /// Entries shown in the filter popup. ExecuteShowFiltertingPopUpCommand replaces the whole
        /// collection on every run, so anything holding the previous instance keeps stale entries;
        /// the search text, Select All, apply and clear handlers all read the current one.
        /// </summary>
        public ObservableCollection<FilterableColumnHeaderItem> FilertableColumnHeaderItems { get => (ObservableCollection<FilterableColumnHeaderItem>)GetValue(FilterablePropertiesProperty); set => SetValue(FilterablePropertiesProperty, value); }
        public static readonly DependencyProperty FilterablePropertiesProperty =
                  DependencyProperty.Register("FilterableProperties", typeof(ObservableCollection<FilterableColumnHeaderItem>), typeof(SSIDataGrid), new PropertyMetadata(null));

        /// <summary>
        /// Determines what symbol that will be used to expand and collapse.
        /// </summary>
        public ExpanderStyle ExpanderStyle { get => (ExpanderStyle)GetValue(ExpanderStyleProperty); set => SetValue(ExpanderStyleProperty, value); }
        /// <summary>
        /// Read only by createNameColumn: Arrow picks the triangle toggle template and every other
        /// value the plus/minus one. The column is built once in OnInitialized, so changing this
        /// later does not rebuild it.
        /// </summary>
        public static readonly DependencyProperty ExpanderStyleProperty =
                  DependencyProperty.Register("ExpanderStyle", typeof(ExpanderStyle), typeof(SSIDataGrid), new PropertyMetadata(ExpanderStyle.Box));

        /// <summary>
        /// When false, OnFilterChanged ignores the popup search text. OnInitialized forces it to
        /// false for hierarchical grids.
        /// </summary>
        public bool AllowFiltering { get => (bool)GetValue(AllowFilteringProperty); set => SetValue(AllowFilteringProperty, value); }
        public static readonly DependencyProperty AllowFilteringProperty =
                  DependencyProperty.Register("AllowFiltering", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false, OnAllowFiltertingPropertyChanged));

        private static void OnAllowFiltertingPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Default 20. The constructor derives EmptyRowHeight from it once, as ControlHeight + 3.
        /// </summary>
        public int ControlHeight { get => (int)GetValue(ControlHeightProperty); set => SetValue(ControlHeightProperty, value); }
        public static readonly DependencyProperty ControlHeightProperty =
                  DependencyProperty.Register("ControlHeight", typeof(int), typeof(SSIDataGrid), new PropertyMetadata(20));

        /// <summary>
        /// Read by HandleEmptyRows when it runs from Loaded or from a render; when false the filler
        /// control gets no items and no resize handler.
        /// </summary>
        public bool DisplayEmptyRows { get => (bool)GetValue(DisplayEmptyRowsProperty); set => SetValue(DisplayEmptyRowsProperty, value); }
        public static readonly DependencyProperty DisplayEmptyRowsProperty =
                  DependencyProperty.Register("DisplayEmptyRows", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(true));

        /// <summary>
        /// This will be computed based on the ControlHeight. It [ControlHeight] + 3.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public double EmptyRowHeight { get => (double)GetValue(EmptyRowHeightProperty); set => SetValue(EmptyRowHeightProperty, value); }

        /// <summary>
        /// Height of one filler row. The default 0 is replaced in the constructor outside design
        /// mode; HandleSizeChanged divides by it but returns early in design mode, where it stays
        /// 0.
        /// </summary>
        public static readonly DependencyProperty EmptyRowHeightProperty =
                  DependencyProperty.Register("EmptyRowHeight", typeof(double), typeof(SSIDataGrid), new PropertyMetadata(0.0));


        [EditorBrowsable(EditorBrowsableState.Never)]
        public Thickness EmptyRowsTopMargin { get => (Thickness)GetValue(EmptyRowsTopMarginProperty); set => SetValue(EmptyRowsTopMarginProperty, value); }

        /// <summary>
        /// Pushes the filler rows below the data: top = EmptyRowHeight × number of rows shown. With
        /// EmptyRowHeight 23 and five rows the margin is (1, 115, 1, 0). Recomputed by
        /// OnItemsChanged and, for hierarchical grids, whenever an item's IsVisible changes.
        /// </summary>
        public static readonly DependencyProperty EmptyRowsTopMarginProperty =
                  DependencyProperty.Register("EmptyRowsTopMargin", typeof(Thickness), typeof(SSIDataGrid), new PropertyMetadata(new Thickness(0)));

        public bool EnableAlternatingRowColor { get => (bool)GetValue(EnableAlternatingRowColorProperty); set => SetValue(EnableAlternatingRowColorProperty, value); }
        /// <summary>
        /// Changes go through OnEnableAlternatingRowColorPropertyChanged, which copies the brush
        /// from the current Style.
        /// </summary>
        public static readonly DependencyProperty EnableAlternatingRowColorProperty =
                  DependencyProperty.Register("EnableAlternatingRowColor", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false, OnEnableAlternatingRowColorPropertyChanged));

        public IList HeadersCollection { get => (IList)GetValue(HeadersCollectionProperty); set => SetValue(HeadersCollectionProperty, value); }
        /// <summary>
        /// Coerced through CoerceHeadersCollection, so reading it yields null whenever IsMapping is
        /// false, while the assigned value is kept as the base value.
        /// </summary>
        public static readonly DependencyProperty HeadersCollectionProperty =
                  DependencyProperty.Register("HeadersCollection", typeof(IList), typeof(SSIDataGrid), new FrameworkPropertyMetadata(null, null, CoerceHeadersCollection));

        public bool IsMapping { get => (bool)GetValue(IsMappingProperty); set => SetValue(IsMappingProperty, value); }
        /// <summary>
        /// Re-running coercion on each change makes the stored HeadersCollection reappear when
        /// IsMapping turns true and read as null again when it turns false.
        /// </summary>
        public static readonly DependencyProperty IsMappingProperty =
                  DependencyProperty.Register("IsMapping", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false, (d, e) => d.CoerceValue(HeadersCollectionProperty)));

        public MouseButtonEventHandler MappingComboboxSelectionChanged { get => (MouseButtonEventHandler)GetValue(MappComboboxSelectionChanged); set => SetValue(MappComboboxSelectionChanged, value); }
        /// <summary>
        /// Its change callback attaches the handler to each row's MouseDoubleClick event through a
        /// new RowStyle.
        /// </summary>
        public static readonly DependencyProperty MappComboboxSelectionChanged =
                  DependencyProperty.Register("MappingComboboxSelectionChanged", typeof(MouseButtonEventHandler), typeof(SSIDataGrid), new PropertyMetadata(null, OnMouseDoubleClickCommandChanged));

        public Dictionary<string, string> MappingDictionary { get => (Dictionary<string, string>)GetValue(MappingDictionaryProperty); set => SetValue(MappingDictionaryProperty, value); }
        public static readonly DependencyProperty MappingDictionaryProperty =
                  DependencyProperty.Register("MappingDictionary", typeof(Dictionary<string, string>), typeof(SSIDataGrid), new PropertyMetadata(null));

        public Theme_e Theme { get => (Theme_e)GetValue(ThemeProperty); set => SetValue(ThemeProperty, value); }
        /// <summary>
        /// Defaults to Default; changes run OnThemePropertyChanged, and OnInitialized overwrites
        /// the value with the theme derived from the Office application version.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty =
                  DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIDataGrid), new PropertyMetadata(Theme_e.Default, OnThemePropertyChanged));

        public bool HighlightWhenChecked { get => (bool)GetValue(HighlightWhenCheckedProperty); set => SetValue(HighlightWhenCheckedProperty, value); }
        public static readonly DependencyProperty HighlightWhenCheckedProperty =
                  DependencyProperty.Register("HighlightWhenChecked", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false));

        public bool HideIsCheckedColumn { get => (bool)GetValue(HideIsCheckedColumnProperty); set => SetValue(HideIsCheckedColumnProperty, value); }
        /// <summary>
        /// Read by AddColumns: when true the hierarchical grid gets only the name column, at index
        /// 0.
        /// </summary>
        public static readonly DependencyProperty HideIsCheckedColumnProperty =
                  DependencyProperty.Register("HideIsCheckedColumn", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false));

        public bool IsHierarchical { get => (bool)GetValue(IsHierarchicalProperty); set => SetValue(IsHierarchicalProperty, value); }
        /// <summary>
        /// Read in OnInitialized to add the tree columns; in OnItemsChanged, where every item must
        /// implement ISSIHierarchicalItem and CanUserAddRows must be false; and by
        /// ApplyFilterCommand, which does nothing while it is true.
        /// </summary>
        public static readonly DependencyProperty IsHierarchicalProperty =
                  DependencyProperty.Register("IsHierarchical", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false));

        /// <summary>
        /// Public properties of the ItemsSource element type, refreshed by RefreshColumns when
        /// ItemsSource changes; left as they were when the element type cannot be found or
        /// TypeHelper.IsSystemType reports it as a system type.
        /// </summary>
        public List<PropertyInfo> ViewModelProperties = new List<PropertyInfo>();

        public SSIDataGrid()
        {
            // Handlers are wired only outside the designer, so design-time rendering never runs
            // the edit, key or auto-column logic.
            if (!DesignerProperties.GetIsInDesignMode(this))
            {
                AutoGeneratingColumn += OnSSIDataGridAutoGeneratingColumn;
                CurrentCellChanged += OnSSIDataGridCurrentCellChanged;
                BeginningEdit += OnSSIDataGridBeginningEdit;
                CellEditEnding += OnSSIDataGridCellEditEnding;
                KeyDown += OnSSIDataGridKeyDown;
                // At construction, before markup assigns any properties, ControlHeight holds its
                // default 20, so this gives 23; later changes to ControlHeight do not update
                // EmptyRowHeight.
                EmptyRowHeight = ControlHeight + 3;
                Columns.CollectionChanged += Columns_CollectionChanged;
            }
        }

        private void Columns_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            switch (e.Action)
            {
                case System.Collections.Specialized.NotifyCollectionChangedAction.Add:
                    foreach (var item in e.NewItems)
                    {
                        var column = item as BRASATECDataGridCustomColumn;
                    }
                    break;

                case System.Collections.Specialized.NotifyCollectionChangedAction.Remove:
                    break;

                case System.Collections.Specialized.NotifyCollectionChangedAction.Replace:
                    break;

                case System.Collections.Specialized.NotifyCollectionChangedAction.Move:
                    break;

                case System.Collections.Specialized.NotifyCollectionChangedAction.Reset:
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Returns the assigned value only while IsMapping is true; a list assigned while IsMapping
        /// is false reads back as null until IsMapping becomes true.
        /// </summary>
        private static object CoerceHeadersCollection(DependencyObject sender, object baseValue)
        {
            var dataGrid = sender as SSIDataGrid;
            if (dataGrid != null && dataGrid.IsMapping)
            {
                return baseValue;
            }

            return null;
        }

        /// <summary>
        /// Returns T for ObservableCollection&lt;T&gt;, and for a generic type whose generic
        /// definition derives from a type named ObservableCollection`1 (only the Name is compared,
        /// not the namespace). Non-generic and other generic sources give null: List&lt;Person&gt;
        /// gives null, ObservableCollection&lt;Person&gt; gives Person. A null argument throws
        /// ArgumentNullException.
        /// </summary>
        private static Type GetListType(object someList)
        {
            if (someList == null)
                throw new ArgumentNullException("someList");

            var type = someList.GetType();

            if (!type.IsGenericType)
                return null;

            var definedType = type.GetGenericTypeDefinition();

            if (definedType != typeof(ObservableCollection<>) && !definedType.BaseType.Name.Equals(typeof(ObservableCollection<>).Name))
                return null;

            return type
                .GetGenericArguments()
                .First();
        }

        /// <summary>
        /// Clears AlternatingRowBackground first, so turning the option off removes the colour;
        /// turning it on copies the AlternatingRowBackground setter from the Style's own Setters
        /// collection, not from BasedOn styles or triggers. Without a Style the current background
        /// is left as it is, and without a matching setter it stays null.
        /// </summary>
        private static void OnEnableAlternatingRowColorPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs eventArgs)
        {
            var actualControl = sender as SSIDataGrid;
            if (actualControl == null)
                return;

            if (actualControl.Style == null)
                return;

            actualControl.AlternatingRowBackground = null;

            if (actualControl.EnableAlternatingRowColor)
            {
                var setter = actualControl.Style.Setters.FirstOrDefault(i => ((i as Setter).Property.Name == "AlternatingRowBackground")) as Setter;
                if (setter != null)
                    actualControl.AlternatingRowBackground = setter.Value as Brush;
            }
        }

        /// <summary>
        /// Acts only on a non-null handler: builds a fresh DataGridRow style holding just the
        /// double-click EventSetter and replaces RowStyle with it, so any earlier row style is
        /// dropped. Setting the property back to null leaves the last style in place.
        /// </summary>
        private static void OnMouseDoubleClickCommandChanged(DependencyObject sender, DependencyPropertyChangedEventArgs eventArgs)
        {

            var actualControl = sender as SSIDataGrid;
            if (actualControl == null)
                return;
            if (actualControl.MappingComboboxSelectionChanged != null)
            {
                var rowStyle = new Style(typeof(DataGridRow));
                rowStyle.Setters.Add(new EventSetter(MouseDoubleClickEvent, actualControl.MappingComboboxSelectionChanged));

                actualControl.RowStyle = rowStyle;
            }
        }

        /// <summary>
        /// Looks up Style resources named after the runtime type plus a suffix, e.g.
        /// SSIDataGrid.Light. VS2010, Office07, Office16 and Office19 use .Light, Office10 uses
        /// .Dark and Office13 uses .Black; any other value, or a missing resource, leaves Style
        /// untouched. Application.Current must be set.
        /// </summary>
        private static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Style lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            var obj = sender as SSIDataGrid;

            if (obj.Theme == Theme_e.VS2010 || obj.Theme == Theme_e.Office07)
            {
                if (lightStyle != null)
                    obj.Style = lightStyle;
            }
            else if (obj.Theme == Theme_e.Office10)
            {
                if (darkStyle != null)
                    obj.Style = darkStyle;
            }
            else if (obj.Theme == Theme_e.Office13)
            {
                if (blackStyle != null)
                    obj.Style = blackStyle;
            }
            else if (obj.Theme == Theme_e.Office16 || obj.Theme == Theme_e.Office19)
            {
                if (lightStyle != null)
                    obj.Style = lightStyle;
            }

            // Re-reads the alternating brush because the new Style may carry a different one; the
            // handler reads the grid's own properties, so empty event args suffice.
            OnEnableAlternatingRowColorPropertyChanged(obj, new DependencyPropertyChangedEventArgs());

            // Column headers bound to IsChecked are redrawn for the new theme as well.
            obj.HandleColHeadersThatAreBoundToIsChecked();
        }

        /// <summary>
        /// Passes the current Theme to every BRASATECDataGridCustomColumn; other column kinds are
        /// skipped. Also run on each theme change.
        /// </summary>
        public void HandleColHeadersThatAreBoundToIsChecked()
        {
            if (this.Columns == null)
                return;

            foreach (var col in this.Columns)
            {
                var ssiCol = col as BRASATECDataGridCustomColumn;
                if (ssiCol != null)
                    ssiCol.HandleColHeaderWhenBoundToIsChecked(this.Theme);
            }
        }

        protected override void OnExecutedCancelEdit(ExecutedRoutedEventArgs e)
        {
            base.OnExecutedCancelEdit(e);
        }

        protected override void OnRowEditEnding(DataGridRowEditEndingEventArgs e)
        {
            base.OnRowEditEnding(e);
        }

        protected override void OnCellEditEnding(DataGridCellEditEndingEventArgs e)
        {
            base.OnCellEditEnding(e);
        }

        /// <summary>
        /// Finds the Part_EmptyRows ItemsControl inside the ScrollViewer template, taking the first
        /// child of the grid's template root as that ScrollViewer. It returns while the template
        /// has produced no visual children yet, and OnRender retries it. DisplayEmptyRows is read
        /// from baseControl, while the tree walk starts from this grid.
        /// </summary>
        private void HandleEmptyRows(SSIDataGrid baseControl)
        {
            if (VisualTreeHelper.GetChildrenCount(this) < 1)
                return;

            ScrollViewer dataGridScrollViewer = VisualTreeHelper.GetChild(VisualTreeHelper.GetChild(this, 0), 0) as ScrollViewer;
            ItemsControl itemsControl = dataGridScrollViewer.Template.FindName("Part_EmptyRows", dataGridScrollViewer) as ItemsControl;
            if (itemsControl == null)
                return;

            // With filler rows off, the control is emptied and unhooked, but EmptyRows stays null,
            // so each later render calls this method again and ends here.
            if (!baseControl.DisplayEmptyRows)
            {
                itemsControl.ItemsSource = null;
                itemsControl.SizeChanged -= new SizeChangedEventHandler(OnEmptyRowsSizeChanged);
                return;
            }

            // A fresh collection each time; removing the handler before adding it keeps exactly
            // one subscription when this runs from both Loaded and OnRender.
            EmptyRows = new ObservableCollection<Thickness>();

            itemsControl.ItemsSource = EmptyRows;
            itemsControl.SizeChanged -= new SizeChangedEventHandler(OnEmptyRowsSizeChanged);
            itemsControl.SizeChanged += new SizeChangedEventHandler(OnEmptyRowsSizeChanged);
            // Fills to the current height at once instead of waiting for the first SizeChanged.
            HandleSizeChanged(itemsControl.ActualHeight);
        }

        /// <summary>
        /// Keeps EmptyRows at floor(height / EmptyRowHeight) entries by trimming from the end or
        /// appending. Example: height 100 with row height 23 gives 4 (100 / 23 ≈ 4.35), and a later
        /// height of 50 trims it to 2. EmptyRows must already exist, which HandleEmptyRows ensures
        /// before hooking the resize handler.
        /// </summary>
        private void HandleSizeChanged(double heightSize)
        {
            if (DesignerProperties.GetIsInDesignMode(this)) return;

            int emptyRowNumbers = (int)(heightSize / EmptyRowHeight);
            int count = EmptyRows.Count;
            if (count > emptyRowNumbers)
            {
                for (int i = count; i > emptyRowNumbers; i--)
                {
                    EmptyRows.RemoveAt(i - 1);
                }
            }
            else
            {
                for (int i = count; i < emptyRowNumbers; i++)
                {
                    EmptyRows.Add(new Thickness(-1, -1, -1, 0));
                }
            }
        }

        /// <summary>
        /// One-shot handler armed by OnSSIDataGridKeyDown. A TextBox editor, derived types
        /// included, is focused and then emptied; other editors keep their value. It unsubscribes
        /// itself, so edits started in other ways keep the cell text.
        /// </summary>
        private void OnBaseControlPreparingCellForEdit(object sender, DataGridPreparingCellForEditEventArgs e)
        {
            e.EditingElement.Focus();
            if (e.EditingElement is TextBox)
                (e.EditingElement as TextBox).Text = string.Empty;

            PreparingCellForEdit -= OnBaseControlPreparingCellForEdit;
        }

        private void OnEmptyRowsSizeChanged(object sender, SizeChangedEventArgs e)
        {
            HandleSizeChanged(e.NewSize.Height);
        }

        private void OnSSIDataGridAutoGeneratingColumn(object sender, DataGridAutoGeneratingColumnEventArgs e)
        {
            if (e.PropertyType.IsGenericType || e.PropertyType.IsEnum)
            {
                e.Cancel = true;
                return;
            }

            if (e.PropertyType == typeof(string) || e.PropertyType == typeof(bool))
            {
                e.Column = new BRASATECDataGridCustomColumn((e.Column as DataGridBoundColumn).Binding);
            }
            else if (e.PropertyType == typeof(DateTime))
            {
                e.Column = new BRASATECDataGridDateTimeColumn((e.Column as DataGridBoundColumn).Binding);
            }
            else if (IsNumericType(e.PropertyType))
            {
                e.Column = new BRASATECDataGridCustomColumn((e.Column as DataGridBoundColumn).Binding);
            }
            else
            {
                ((((e.Column as DataGridTextColumn)).Binding as Binding)).UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;
            }
        }

        /// <summary>
        /// KeyDown is unhooked for the whole edit so keys typed into the editor never start a new
        /// edit; OnSSIDataGridCellEditEnding hooks it back.
        /// </summary>
        private void OnSSIDataGridBeginningEdit(object sender, DataGridBeginningEditEventArgs e)
        {
            KeyDown -= OnSSIDataGridKeyDown;
        }

        /// <summary>
        /// When the row reports a validation error, puts the item's current property value back
        /// into the editor so the invalid input is discarded. The property name is the column's
        /// ClipboardContentBinding path, looked up as one property on the item's runtime type.
        /// Editors are matched by exact type: TextBox, BRASATECTextBox, BRASATECComboBox and
        /// SSICheckBox; any other editor is left as it is.
        /// </summary>
        private void OnSSIDataGridCellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
            if (Validation.GetHasError(e.Row))
            {
                var ele = e.EditingElement;
                Type t = ele.GetType();

                var colBinding = e.Column.ClipboardContentBinding as Binding;
                var colValueToUndo = colBinding.Path.Path;
                var originalValue = e.Row.Item.GetType().GetProperty(colValueToUndo).GetValue(e.Row.Item);

                if (t == typeof(TextBox))
                {
                    (ele as TextBox).Text = originalValue?.ToString();
                }
                else if (t == typeof(BRASATECTextBox))
                {
                    (ele as BRASATECTextBox).Text = originalValue?.ToString();
                }
                else if (t == typeof(BRASATECComboBox))
                {
                    (ele as BRASATECComboBox).SelectedItem = originalValue;
                }
                else if (t == typeof(SSICheckBox))
                {
                    (ele as SSICheckBox).IsChecked = (bool)originalValue;
                }
            }
            // Runs on commit and cancel alike, ending the KeyDown pause begun in
            // OnSSIDataGridBeginningEdit.
            KeyDown += OnSSIDataGridKeyDown;
        }

        /// <summary>
        /// Opens the editor as soon as a writable custom or date column cell becomes current, but
        /// only for property types other than string, bool and numeric, e.g. DateTime or an enum.
        /// String and numeric cells instead wait for a keystroke in OnSSIDataGridKeyDown. A column
        /// without a binding begins editing when it has an EditingCellTemplate and throws
        /// otherwise. Every exception is rethrown as a plain Exception carrying the caught message
        /// and stack trace.
        /// </summary>
        private void OnSSIDataGridCurrentCellChanged(object sender, EventArgs e)
        {
            var currentGrid = sender as SSIDataGrid;
            if (currentGrid == null || currentGrid.CurrentCell.Column == null || currentGrid.CurrentCell.Column.IsReadOnly == true)
            {
                return;
            }
            try
            {
                var currentColumnType = currentGrid.CurrentCell.Column.GetType();
                // Exact type comparison: subclasses of these column types do not open on focus.
                if (currentColumnType == typeof(BRASATECDataGridCustomColumn) || currentColumnType == typeof(BRASATECDataGridDateTimeColumn))
                {
                    var column = currentGrid.CurrentCell.Column as BRASATECDataGridCustomColumn;

                    var bindingUsedOnCurrentColumn = column.Binding as Binding;
                    if (bindingUsedOnCurrentColumn == null)
                    {
                        if (column.EditingCellTemplate != null)
                        {
                            currentGrid.BeginEdit();
                            return;
                        }

                        throw new Exception("There is no binding on the current column. The operation is not possible. [Err_NoBindingOnColumn]");
                    }

                    // A null Path shows a message box and then throws.
                    var propertyPath = bindingUsedOnCurrentColumn.Path;
                    if (propertyPath == null)
                    {
                        MessageBox.Show("The operation is not possible. The DataGrid's itemsource underlying type is not a reference type. [Err_ItemSourceOfToSystemType]", "Error");
                        throw new Exception("You are binding to a system type that cannot be edited.");
                    }

                    var propertyName = propertyPath.Path;

                    // Resolved by name on the current item's runtime type; an unknown name leaves
                    // the cell as it is.
                    var propertyOfSelect = currentGrid.CurrentCell.Item.GetType().GetProperties().FirstOrDefault(i => i.Name == propertyName);

                    Type propertyType = propertyOfSelect?.PropertyType;
                    if (propertyType == null) return;
                    if (propertyType != typeof(string) && propertyType != typeof(bool) && !IsNumericType(propertyType))
                    {
                        currentGrid.BeginEdit();
                    }
                }
            }
            catch (Exception exception)
            {
                throw new Exception(exception.Message + "\n" + exception.StackTrace);
            }
        }

        /// <summary>
        /// Starts editing the current cell when a printable key is pressed outside an edit, so
        /// typing replaces the cell content. Key.D0 through Key.Z covers the digit row and the
        /// letters, which are contiguous in the Key enumeration; the local list adds the numeric
        /// keypad, OEM punctuation and the arithmetic keys. Other keys, such as arrows, Tab or
        /// Enter, return early and keep the grid's normal handling.
        /// </summary>
        private void OnSSIDataGridKeyDown(object sender, KeyEventArgs e)
        {
            var specialCharacterOnTopOfAlphanumeric = GetAllowedSpecialCharacters().Any(x => x == e.Key);

            // Rebuilt on every key press and used only to test membership.
            List<Key> GetAllowedSpecialCharacters()
            {
                return new List<Key>
                {
                    Key.NumPad0, Key.NumPad1, Key.NumPad2, Key.NumPad3, Key.NumPad4,
                    Key.NumPad5, Key.NumPad6, Key.NumPad7, Key.NumPad8, Key.NumPad9,
                    Key.OemMinus, Key.OemPlus, Key.Oem102, Key.OemPeriod, Key.OemComma,
                    Key.Oem2, Key.Oem7, Key.Oem1, Key.Oem5, Key.Oem4, Key.Oem6, Key.Oem3,
                    Key.Add, Key.Subtract, Key.Multiply, Key.Divide
                };
            }

            if ((e.Key >= Key.D0 && e.Key <= Key.Z) || specialCharacterOnTopOfAlphanumeric == true)
            {
            }
            else
            {
                return;
            }

            var currentGrid = sender as SSIDataGrid;
            if (currentGrid == null || currentGrid.CurrentCell.Column == null)
                return;
            try
            {
                // For a custom column, a keystroke starts an edit only for string or numeric
                // properties, or when the property cannot be found; bool, DateTime and other types
                // return here. Other column types always go on to BeginEdit.
                if (currentGrid.CurrentCell.Column.GetType() == typeof(BRASATECDataGridCustomColumn))
                {
                    var bindingUsedOnCurrentColumn = (currentGrid.CurrentCell.Column as BRASATECDataGridCustomColumn).Binding as Binding;
                    var propertyPath = bindingUsedOnCurrentColumn?.Path;
                    var propertyName = propertyPath?.Path;
                    Type currEditedPropType =
                        currentGrid.CurrentCell.Item.GetType().GetProperties().FirstOrDefault(i => i.Name == propertyName)?.PropertyType;

                    if (currEditedPropType != null && currEditedPropType != typeof(string) && !IsNumericType(currEditedPropType))
                    {
                        return;
                    }
                }

                // The handler removes itself after its first run, or is removed here when no edit
                // begins. It clears a TextBox editor only for edits that began with a keystroke,
                // and the key then becomes the first character typed.
                PreparingCellForEdit += OnBaseControlPreparingCellForEdit;

                if (!currentGrid.BeginEdit())
                    PreparingCellForEdit -= OnBaseControlPreparingCellForEdit;
            }
            catch (Exception exception)
            {
                throw new Exception(exception.Message + "\n" + exception.StackTrace);
            }
        }

        /// <summary>
        /// By Loaded the template is normally applied, so the filler rows can be located and
        /// filled.
        /// </summary>
        private void OnSSIDataGridLoaded(object sender, RoutedEventArgs e)
        {
            SSIDataGrid baseControl = sender as SSIDataGrid;
            HandleEmptyRows(baseControl);
        }

        /// <summary>
        /// Called from OnPropertyChanged whenever ItemsSource changes.
        /// </summary>
        private void RefreshColumns()
        {
            if (ItemsSource != null)
            {
                var itemType = GetListType(ItemsSource);
                if (itemType != null && !TypeHelper.IsSystemType(itemType))
                {
                    ViewModelProperties = itemType.GetProperties().ToList();
                }
            }
        }

        public bool IsBusy { get => (bool)GetValue(IsBusyProperty); set => SetValue(IsBusyProperty, value); }

        public static readonly DependencyProperty IsBusyProperty =
                  DependencyProperty.Register("IsBusy", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false));

        /// <summary>
        /// Hooks Loaded once (remove, then add), then replaces Theme with the one derived from the
        /// Office application version whenever they differ. That overrides a Theme set in markup
        /// and applies its style through OnThemePropertyChanged. For hierarchical grids it adds the
        /// tree columns, which needs ItemsSource to be set by now, and turns filtering off.
        /// Exceptions are rethrown as a plain Exception holding the caught message and stack trace.
        /// </summary>
        protected override void OnInitialized(EventArgs e)
        {
            try
            {
                base.OnInitialized(e);

                Loaded -= OnSSIDataGridLoaded;
                Loaded += OnSSIDataGridLoaded;

                var officeVersionTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extensions.Extension.GetOfficeApplicationVersion());
                if (Theme != officeVersionTheme)
                {
                    Theme = officeVersionTheme;
                }
                if (IsHierarchical)
                {
                    if (!DesignerProperties.GetIsInDesignMode(this))
                        AddColumns();
                    AllowFiltering = false;
                }
            }
            catch (Exception exception)
            {
                throw new Exception(exception.Message + "\n" + exception.StackTrace);
            }
        }

        /// <summary>
        /// Inserts at the front so declared and generated columns follow: checkbox at 0 and name at
        /// 1, or only the name at 0 when HideIsCheckedColumn is true.
        /// </summary>
        private void AddColumns()
        {
            if (!HideIsCheckedColumn)
            {
                this.Columns.Insert(0, createCheckBoxColumn());
                this.Columns.Insert(1, createNameColumn());
            }
            else
            {
                this.Columns.Insert(0, createNameColumn());
            }
        }

        /// <summary>
        /// A WinForms form shared by every grid; it is created while containers are prepared, and
        /// it is disposed and set back to null when it closes.
        /// </summary>
        public static SSIWaitIndicator.SSIWaitIndicator WaitIndicator { get; set; }

        protected override void OnAddingNewItem(AddingNewItemEventArgs e)
        {
            base.OnAddingNewItem(e);
        }

        /// <summary>
        /// Static state shared by all grids: the expected number of containers, whether the
        /// indicator is armed, and whether the form has already closed for the current run.
        /// </summary>
        static int numberOfItemsToLoad = 100;

        static bool enableWaitIndicator = false;
        static bool formClosed = false;
        /// <summary>
        /// Arms the indicator for the containers prepared next; clearing formClosed lets a new form
        /// be created once the previous one has closed.
        /// </summary>
        public static void EnableWaitIndicator(int _numberOfItemsToLoad = 100)
        {
            enableWaitIndicator = true;
            formClosed = false;
            numberOfItemsToLoad = _numberOfItemsToLoad;
        }

        /// <summary>
        /// Called once per row container. While armed, the first call creates and shows the form
        /// with the bar at 2 of numberOfItemsToLoad. Each later call replaces LoadingAction with
        /// one bound to its item and runs it; on the form's thread it writes "Loading
        /// &lt;name&gt;..." and adds 1 to the bar. With the default 100, the 2nd container moves
        /// the bar from 2 to 3, and the 100th finds it at 100 and closes the form. After that the
        /// form is null and formClosed is true, so neither branch runs until EnableWaitIndicator is
        /// called again.
        /// </summary>
        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            if (enableWaitIndicator == false)
            {
                base.PrepareContainerForItemOverride(element, item);
                return;
            }

            if (WaitIndicator == null && formClosed == false)
            {
                // WinForms visual styles must be enabled before the form's controls are created to
                // affect them.
                System.Windows.Forms.Application.EnableVisualStyles();
                WaitIndicator = new SSIWaitIndicator.SSIWaitIndicator();
                WaitIndicator.ProgressBar.Step = 1;
                WaitIndicator.ProgressBar.Value = 2;
                WaitIndicator.TopMost = true;
                WaitIndicator.ProgressBar.Maximum = numberOfItemsToLoad;
                WaitIndicator.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Blocks;
                WaitIndicator.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                WaitIndicator.Show();
            }
            else if (WaitIndicator != null)
            {
                // Invoke runs the update synchronously on the thread that owns the form.
                WaitIndicator.LoadingAction = (e) =>
                {
                    WaitIndicator.Invoke(new Action(() =>
                    {
                        // Items implementing IWaitIndicatorItem supply their own label text;
                        // others use ToString().
                        string itemName;
                        if (item is IWaitIndicatorItem waitIndicatorItem)
                            itemName = waitIndicatorItem.WaitIndicatorName;
                        else
                            itemName = item.ToString();

                        (e as System.Windows.Forms.Label).Text = "Loading " + itemName + "...";
                        int val = WaitIndicator.ProgressBar.Value;
                        // Reaching the count pins the bar at its maximum, arranges disposal for
                        // when the form closes, and then closes it.
                        if (val >= numberOfItemsToLoad)
                        {
                            WaitIndicator.ProgressBar.Maximum = numberOfItemsToLoad;
                            WaitIndicator.ProgressBar.Value = numberOfItemsToLoad;
                            WaitIndicator.FormClosed += (a, b) =>
                            {
                                WaitIndicator.Dispose();
                                WaitIndicator = null;
                            };

                            WaitIndicator.ProgressBar.Update();
                            WaitIndicator.Close();
                            formClosed = true;
                        }
                        else
                        {
                            WaitIndicator.ProgressBar.Value = val + 1;
                            WaitIndicator.ProgressBar.Update();
                            (e as System.Windows.Forms.Label).Update();
                            WaitIndicator.label1.Update();
                        }
                    }));
                };
                WaitIndicator.LoadingAction(WaitIndicator.Label);
                // Shows the form again if it was hidden but not yet closed.
                if (formClosed == false && WaitIndicator.Visible == false)
                {
                    WaitIndicator.Show();
                }
            }
            base.PrepareContainerForItemOverride(element, item);
        }

        #region HierarichalSupport

        private DelegateCommand<object> expandAllCommand;

        public DelegateCommand<object> ExpandAllCommand
        {
            get
            {
                return expandAllCommand ?? (expandAllCommand = new DelegateCommand<object>(ExecuteExpandAllCommand, CanExecuteExpandAllCommand));
            }
        }

        /// <summary>
        /// Expands the item and marks every descendant returned by GetAllChildren as visible and
        /// expanded, so the whole subtree opens at once. A parameter that is not an
        /// ISSIHierarchicalItem does nothing.
        /// </summary>
        private void ExecuteExpandAllCommand(object parameter)
        {
            var item = parameter as ISSIHierarchicalItem;
            if (item == null)
                return;

            item.IsExpanded = true;
            var itemChildren = item.GetAllChildren();

            if (item.Children != null)
            {
                foreach (var child in itemChildren)
                {
                    child.IsVisible = true;
                    child.IsExpanded = true;
                }
            }
        }

        private bool CanExecuteExpandAllCommand(object parameter)
        {
            return true;
        }

        private DelegateCommand<object> expandCommand;

        public DelegateCommand<object> ExpandCommand
        {
            get
            {
                return expandCommand ?? (expandCommand = new DelegateCommand<object>(ExecuteExpandCommand, CanExecuteExpandCommand));
            }
        }

        private void ExecuteExpandCommand(object item)
        {
            expandSelectedItem(item);
        }

        /// <summary>
        /// Collapses the whole subtree first, then shows only the direct children when the item is
        /// expanded. The toggle's IsChecked is two-way bound to IsExpanded, and a ToggleButton
        /// flips IsChecked before running its command, so IsExpanded already holds the new state
        /// here. Example: for A &gt; B &gt; C, expanding A leaves B visible and collapsed and C
        /// hidden; collapsing A hides both.
        /// </summary>
        private bool expandSelectedItem(object o)
        {
            var item = o as ISSIHierarchicalItem;
            if (item == null)
                return false;

            var itemChildren = item.Children;

            foreach (var child in item.GetAllChildren())
            {
                child.IsVisible = false;
                child.IsExpanded = false;
            }

            if (item.IsExpanded)
            {
                foreach (var child in itemChildren)
                {
                    child.IsVisible = true;
                    child.IsExpanded = false;
                }
            }
            else
            {
                foreach (var child in itemChildren)
                {
                    child.IsVisible = false;
                    child.IsExpanded = false;
                }
            }

            return true;
        }

        private bool CanExecuteExpandCommand(object item)
        {
            return true;
        }

        /// <summary>
        /// Parses hex into a brush, except for Office13, which always gets the fixed colour string
        /// in its case. Every other case gives the same result as the fallback after the switch.
        /// </summary>
        public static SolidColorBrush getColorFromHexTriggerAware(string hex, Theme_e theme)
        {
            switch (theme)
            {
                case Theme_e.Office07:
                case Theme_e.VS2010:
                case Theme_e.VS2012:
                case Theme_e.Office10:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
                case Theme_e.Office13:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom("#FFFFFF");
                case Theme_e.Office16:
                case Theme_e.Office19:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
            }
            return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
        }

        /// <summary>
        /// Works like getColorFromHexTriggerAware, with a different fixed colour string for
        /// Office13.
        /// </summary>
        public static SolidColorBrush getColorFromHexIsMouserOver(string hex, Theme_e theme)
        {
            switch (theme)
            {
                case Theme_e.VS2010:
                case Theme_e.Office07:
                case Theme_e.VS2012:
                case Theme_e.Office10:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
                case Theme_e.Office13:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom("#007ACB");
                case Theme_e.Office16:
                case Theme_e.Office19:
                    return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
            }
            return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
        }

        /// <summary>
        /// BrushConverter parses #RRGGBB or #AARRGGBB strings and throws on text it cannot parse.
        /// </summary>
        public static SolidColorBrush getColorFromHex(string hex)
        {
            return (SolidColorBrush)new BrushConverter().ConvertFrom(hex);
        }

        /// <summary>
        /// Builds the Box-style toggle: a 10×10 gray-bordered square showing "+", whose text turns
        /// to "-" while the button is checked; the mouse-over trigger changes the text's
        /// Foreground. All setters target the TextBlock named ExpandPath.
        /// </summary>
        private ControlTemplate getPlusMinusTemplateForToggleButton()
        {
            ControlTemplate controlTemplate = new ControlTemplate(typeof(ToggleButton));

            FrameworkElementFactory factoryPath = new FrameworkElementFactory(typeof(TextBlock));
            factoryPath.SetValue(TextBlock.TextProperty, "+");
            factoryPath.SetValue(FrameworkElement.MarginProperty, new Thickness(0, -1, 0, 0));
            factoryPath.SetValue(TextBlock.VerticalAlignmentProperty, VerticalAlignment.Center);
            factoryPath.SetValue(TextBlock.HorizontalAlignmentProperty, HorizontalAlignment.Center);
            factoryPath.Name = "ExpandPath";

            //Background
            FrameworkElementFactory bkGround = new FrameworkElementFactory(typeof(Border));
            bkGround.SetValue(TextBlock.VerticalAlignmentProperty, VerticalAlignment.Center);
            bkGround.SetValue(Border.BackgroundProperty, getColorFromHex("#00FFFFFF"));
            bkGround.SetValue(FrameworkElement.WidthProperty, 10d);
            bkGround.SetValue(Border.BorderBrushProperty, Brushes.Gray);
            bkGround.SetValue(Border.BorderThicknessProperty, new Thickness(1));
            bkGround.SetValue(FrameworkElement.HeightProperty, 10d);

            bkGround.AppendChild(factoryPath);

            //-----------------------------------------------------------
            //Triggers
            //-----------------------------------------------------------
            //Hover trigger
            Setter setBlueStrokeOnHoverSetter = new Setter();
            setBlueStrokeOnHoverSetter.Property = TextBlock.ForegroundProperty;
            setBlueStrokeOnHoverSetter.TargetName = "ExpandPath";
            setBlueStrokeOnHoverSetter.Value = getColorFromHex("#FF1BBBFA");

            Trigger setBlueStrokeTrigger = new Trigger();
            setBlueStrokeTrigger.Property = UIElement.IsMouseOverProperty;
            setBlueStrokeTrigger.Value = true;
            setBlueStrokeTrigger.Setters.Add(setBlueStrokeOnHoverSetter);

            //-----------------------------------------------------------
            //Expanded trigger
            Setter setDarkGreyFillOnExpandSetter = new Setter();
            setDarkGreyFillOnExpandSetter.Property = Shape.StrokeProperty;
            setDarkGreyFillOnExpandSetter.TargetName = "ExpandPath";
            setDarkGreyFillOnExpandSetter.Value = getColorFromHex("#FF262626");

            Setter setLightGreyOnExpandFillSetter = new Setter();
            setLightGreyOnExpandFillSetter.Property = Shape.FillProperty;
            setLightGreyOnExpandFillSetter.TargetName = "ExpandPath";
            setLightGreyOnExpandFillSetter.Value = getColorFromHex("#FF595959");

            Setter setMinusOnExpandSetter = new Setter();
            setMinusOnExpandSetter.Property = TextBlock.TextProperty;
            setMinusOnExpandSetter.TargetName = "ExpandPath";
            setMinusOnExpandSetter.Value = "-";

            Trigger setTrigger = new Trigger();
            setTrigger.Property = ToggleButton.IsCheckedProperty;
            setTrigger.Value = true;

            setTrigger.Setters.Add(setDarkGreyFillOnExpandSetter);
            setTrigger.Setters.Add(setLightGreyOnExpandFillSetter);
            setTrigger.Setters.Add(setMinusOnExpandSetter);

            //-----------------------------------------------------------
            controlTemplate.VisualTree = bkGround;
            controlTemplate.Triggers.Add(setBlueStrokeTrigger);
            controlTemplate.Triggers.Add(setTrigger);

            return controlTemplate;
        }

        /// <summary>
        /// Builds the Arrow-style toggle: a small triangle path rotated 135° about (3, 3) and
        /// turned to 180° while checked. Its Fill and Stroke are bound to this grid's Theme through
        /// converters, so they follow theme changes, while the hover and checked trigger colours
        /// are computed from Theme once, when the template is built. The 16×16 border with padding
        /// 5 leaves a 6×6 area, matching the 6-unit path.
        /// </summary>
        private ControlTemplate getTriangleTemplateForToggleButton()
        {
            ControlTemplate controlTemplate = new ControlTemplate(typeof(ToggleButton));

            //Current degree is 135 + 45 = 180 = Pointing up
            FrameworkElementFactory factoryPath = new FrameworkElementFactory(typeof(System.Windows.Shapes.Path));
            //-----------------------------------------------------------
            Binding fillBinding = new Binding("Theme");
            fillBinding.Source = this;
            fillBinding.Converter = new FillColorBindingConverter();
            Binding strokeBinding = new Binding("Theme");
            strokeBinding.Source = this;
            strokeBinding.Converter = new StrokeColorBindingConverter();
            //-----------------------------------------------------------
            factoryPath.SetBinding(Shape.FillProperty, fillBinding);
            factoryPath.SetBinding(Shape.StrokeProperty, strokeBinding);
            factoryPath.Name = "ExpandPath";
            // The path text goes through a binding so that the default value conversion turns the
            // string into the Geometry that Path.Data expects.
            Binding binding = new Binding();
            binding.Source = "M0,0L0,6L6,0z";
            factoryPath.SetValue(System.Windows.Shapes.Path.DataProperty, binding);
            factoryPath.SetValue(FrameworkElement.RenderTransformProperty, new RotateTransform { Angle = 135, CenterX = 3, CenterY = 3 });

            //Background
            FrameworkElementFactory bkGround = new FrameworkElementFactory(typeof(Border));
            bkGround.SetValue(Border.PaddingProperty, new Thickness(5, 5, 5, 5));
            bkGround.SetValue(Border.BackgroundProperty, getColorFromHex("#00FFFFFF"));
            bkGround.SetValue(FrameworkElement.WidthProperty, 16.0d);
            bkGround.SetValue(FrameworkElement.HeightProperty, 16.0d);
            bkGround.AppendChild(factoryPath);

            //-----------------------------------------------------------
            //Triggers
            //-----------------------------------------------------------
            //Hover trigger
            Setter setBlueStrokeOnHoverSetter = new Setter();
            setBlueStrokeOnHoverSetter.Property = Shape.StrokeProperty;
            setBlueStrokeOnHoverSetter.TargetName = "ExpandPath";
            setBlueStrokeOnHoverSetter.Value = getColorFromHexIsMouserOver("#FF1BBBFA", Theme);

            Setter setHoverBkColor = new Setter();
            setHoverBkColor.Property = Shape.FillProperty;
            setHoverBkColor.TargetName = "ExpandPath";
            setHoverBkColor.Value = getColorFromHexTriggerAware("#00FFFFFF", Theme);

            Trigger setBlueStrokeTrigger = new Trigger();
            setBlueStrokeTrigger.Property = UIElement.IsMouseOverProperty;
            setBlueStrokeTrigger.Value = true;
            setBlueStrokeTrigger.Setters.Add(setBlueStrokeOnHoverSetter);
            setBlueStrokeTrigger.Setters.Add(setHoverBkColor);

            //-----------------------------------------------------------
            //Expanded trigger
            Setter setDarkGreyFillOnExpandSetter = new Setter();
            setDarkGreyFillOnExpandSetter.Property = Shape.StrokeProperty;
            setDarkGreyFillOnExpandSetter.TargetName = "ExpandPath";
            setDarkGreyFillOnExpandSetter.Value = getColorFromHexTriggerAware("#FF262626", Theme);

            Setter setLightGreyOnExpandFillSetter = new Setter();
            setLightGreyOnExpandFillSetter.Property = Shape.FillProperty;
            setLightGreyOnExpandFillSetter.TargetName = "ExpandPath";
            setLightGreyOnExpandFillSetter.Value = getColorFromHexTriggerAware("#FF595959", Theme);

            Setter setUpOnExpand = new Setter();
            setUpOnExpand.Property = FrameworkElement.RenderTransformProperty;
            setUpOnExpand.TargetName = "ExpandPath";
            setUpOnExpand.Value = new RotateTransform { Angle = 180, CenterX = 3, CenterY = 3 };

            Trigger setTrigger = new Trigger();
            setTrigger.Property = ToggleButton.IsCheckedProperty;
            setTrigger.Value = true;

            setTrigger.Setters.Add(setDarkGreyFillOnExpandSetter);
            setTrigger.Setters.Add(setLightGreyOnExpandFillSetter);
            setTrigger.Setters.Add(setUpOnExpand);

            //-----------------------------------------------------------
            controlTemplate.VisualTree = bkGround;
            controlTemplate.Triggers.Add(setBlueStrokeTrigger);
            controlTemplate.Triggers.Add(setTrigger);

            return controlTemplate;
        }

        /// <summary>
        /// Builds the tree column. The header text is "Name", or the DescriptionAttribute of the
        /// element type's Name property when the source is an ObservableCollection&lt;T&gt;. Each
        /// cell is a DockPanel holding an indentation TextBlock bound to Parent through
        /// IndentationConverter, the expander toggle, the Thumbnail image and the Name text,
        /// trimmed with an ellipsis and repeated as its tooltip. The column takes the remaining
        /// width (1*) and throws when ItemsSource is still null.
        /// </summary>
        private DataGridTemplateColumn createNameColumn()
        {
            var col = new DataGridTemplateColumn();

            string col1Header = "Name";
            col.SortMemberPath = col1Header;
            col.CanUserSort = true;

            PropertyInfo nameProperty = null;
            if (ItemsSource == null)
                throw new NullReferenceException("When IsHierarchical is true, you must specify an item source so we can create the name column.");

            var itemsSourceType = ItemsSource.GetType();
            if (itemsSourceType.IsGenericType && itemsSourceType.GetGenericTypeDefinition().IsAssignableFrom(typeof(ObservableCollection<>)))
            {
                nameProperty = (itemsSourceType.GenericTypeArguments[0]
                                    .GetProperties())?.FirstOrDefault(x => x.Name.Equals(nameof(ISSIHierarchicalItem.Name)));

                if (nameProperty != null)
                {

                    var desc = nameProperty.GetCustomAttribute<DescriptionAttribute>();
                    if (desc != null)
                    {
                        col1Header = desc.Description;
                    }
                }

            }

            // Headers are HeaderProxy objects that point back to this grid.
            HeaderProxy proxy = new HeaderProxy(col1Header);
            proxy.OwningDataGrid = this;
            col.Header = proxy;

            //Now take care of the cell template.
            ControlTemplate ctrlTemp;
            if (ExpanderStyle == ExpanderStyle.Arrow)
            {
                ctrlTemp = getTriangleTemplateForToggleButton();
            }
            else
            {
                ctrlTemp = getPlusMinusTemplateForToggleButton();
            }

            Style toggleButtonStyle = new Style(typeof(ToggleButton));
            toggleButtonStyle.Setters.Add(new Setter(ToggleButton.FocusableProperty, false));
            toggleButtonStyle.Setters.Add(new Setter(ToggleButton.WidthProperty, 16d));
            toggleButtonStyle.Setters.Add(new Setter(ToggleButton.HeightProperty, 16d));
            toggleButtonStyle.Setters.Add(new Setter(ToggleButton.TemplateProperty, ctrlTemp));


            Binding indentationBinding = new Binding("Parent");
            indentationBinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;
            indentationBinding.Converter = new IndentationConverter();

            FrameworkElementFactory indentationFactory = new FrameworkElementFactory(typeof(BRASATECTextBlock));
            indentationFactory.SetBinding(BRASATECTextBlock.TextProperty, indentationBinding);


            FrameworkElementFactory ToggleButtonfactory = new FrameworkElementFactory(typeof(ToggleButton));

            // The toggle's visibility follows HasChildren through
            // ReserveSpaceBooleanToVisibilityConverter.
            Binding tbVisibilityBinding = new Binding("HasChildren");
            tbVisibilityBinding.Converter = new ReserveSpaceBooleanToVisibilityConverter();

            ToggleButtonfactory.SetBinding(ToggleButton.VisibilityProperty, tbVisibilityBinding);
            Binding tbcBinding = new Binding("IsExpanded");
            tbcBinding.Mode = BindingMode.TwoWay;
            tbcBinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;

            ToggleButtonfactory.SetBinding(ToggleButton.IsCheckedProperty, tbcBinding);

            // Press mode toggles on mouse down, and the command receives the row item through the
            // "." binding below.
            ToggleButtonfactory.SetValue(ToggleButton.ClickModeProperty, System.Windows.Controls.ClickMode.Press);
            ToggleButtonfactory.SetValue(ToggleButton.CommandProperty, ExpandCommand);
            ToggleButtonfactory.SetBinding(ToggleButton.CommandParameterProperty, new Binding("."));
            ToggleButtonfactory.SetValue(ToggleButton.StyleProperty, toggleButtonStyle);

            FrameworkElementFactory imageFactory = new FrameworkElementFactory(typeof(Image));

            imageFactory.SetBinding(Image.IsEnabledProperty, new Binding("UseThumbnail"));
            imageFactory.SetValue(Image.SnapsToDevicePixelsProperty, true);
            imageFactory.SetValue(Image.VerticalAlignmentProperty, VerticalAlignment.Center);
            imageFactory.SetBinding(Image.SourceProperty, new Binding("Thumbnail"));
            imageFactory.SetValue(Image.StretchProperty, Stretch.None);



            Binding tbabinding = new Binding("Name");
            tbabinding.Mode = BindingMode.TwoWay;
            tbabinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;

            FrameworkElementFactory tbofactory = new FrameworkElementFactory(typeof(BRASATECTextBlock));
            tbofactory.SetBinding(BRASATECTextBlock.TextProperty, tbabinding);
            tbofactory.SetBinding(BRASATECTextBlock.ToolTipProperty, tbabinding);
            tbofactory.SetValue(BRASATECTextBlock.MarginProperty, new Thickness(2, 0, 0, 0));
            tbofactory.SetValue(BRASATECTextBlock.VerticalAlignmentProperty, VerticalAlignment.Center);
            tbofactory.SetValue(BRASATECTextBlock.TextTrimmingProperty, TextTrimming.CharacterEllipsis);

            Binding tbiBinding = new Binding("Parent");
            tbiBinding.Converter = new IndentationConverter();

            FrameworkElementFactory tbifactory = new FrameworkElementFactory(typeof(TextBlock));
            tbifactory.SetBinding(TextBlock.TextProperty, tbiBinding);

            FrameworkElementFactory dpFactory = new FrameworkElementFactory(typeof(DockPanel));
            dpFactory.SetValue(DockPanel.MinHeightProperty, 20.0);
            dpFactory.SetValue(DockPanel.VerticalAlignmentProperty, VerticalAlignment.Center);

            dpFactory.AppendChild(tbifactory);
            dpFactory.AppendChild(ToggleButtonfactory);
            dpFactory.AppendChild(imageFactory);
            dpFactory.AppendChild(tbofactory);


            DataTemplate dataTemplate = new DataTemplate
            {
                VisualTree = dpFactory
            };

            col.CellTemplate = dataTemplate;
            col.Width = new DataGridLength(1, DataGridLengthUnitType.Star);

            return col;
        }

        /// <summary>
        /// Builds the 30-wide IsChecked column with an empty header; SortMemberPath is set to
        /// IsChecked, but user sorting is turned off.
        /// </summary>
        private DataGridTemplateColumn createCheckBoxColumn()
        {
            var col = new DataGridTemplateColumn();

            Binding b = new Binding("IsChecked");
            b.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;

            FrameworkElementFactory factory = new FrameworkElementFactory(typeof(SSICheckBox));
            factory.SetBinding(ToggleButton.IsCheckedProperty, b);
            factory.SetValue(DockPanel.VerticalAlignmentProperty, VerticalAlignment.Center);
            factory.SetValue(DockPanel.HorizontalAlignmentProperty, HorizontalAlignment.Center);
            DataTemplate dataTemplate = new DataTemplate
            {
                VisualTree = factory
            };

            col.CellTemplate = dataTemplate;

            HeaderProxy proxy = new HeaderProxy(string.Empty);
            proxy.OwningDataGrid = this;
            col.Header = proxy;
            col.Width = new DataGridLength(30);
            col.SortMemberPath = nameof(ISSIHierarchicalItem.IsChecked);
            col.CanUserSort = false;
            return col;
        }

        /// <summary>
        /// For hierarchical grids, every item must cast to ISSIHierarchicalItem and CanUserAddRows
        /// must be false; DataGrid's default is true, so it has to be set explicitly. Each item's
        /// PropertyChanged is hooked, removed first so repeated calls do not stack handlers, so
        /// that IsVisible changes resize the filler margin. The margin counts visible items only:
        /// 10 items with 4 visible and row height 23 give a top of 92. Other grids count all items.
        /// </summary>
        protected override void OnItemsChanged(System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            base.OnItemsChanged(e);
            if (IsHierarchical)
            {
                if (CanUserAddRows)
                {
                    throw new NotImplementedException("Adding items is not supported IsHierarchical is true. Set $CanUserAddRows = false");
                }

                ISSIHierarchicalItem[] list = null;
                try
                {
                    // The cast fails on the first item that is not an ISSIHierarchicalItem, and
                    // the exception is rethrown with a message naming the interface.
                    list = this.Items.Cast<ISSIHierarchicalItem>().ToArray();
                }
                catch (InvalidCastException ex)
                {
                    throw new InvalidCastException("Failed to cast your item source generic type to ISSIHierarchicalItem. Make sure it implements ISSIHierarchicalItem", ex);
                }

                if (list != null)
                {
                    foreach (var obj in list)
                    {
                        obj.PropertyChanged -= Item_PropertyChanged;
                        obj.PropertyChanged += Item_PropertyChanged;
                    }
                }

                EmptyRowsTopMargin = new Thickness(1, EmptyRowHeight * list.Where(x => x.IsVisible).ToArray().Count(), 1, 0);

                return;
            }

            EmptyRowsTopMargin = new Thickness(1, EmptyRowHeight * Items.Count, 1, 0);
        }

        /// <summary>
        /// Counts the visible items in Items again on every IsVisible change, so the margin follows
        /// expanding, collapsing and filtering.
        /// </summary>
        private void Item_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("IsVisible"))
            {
                var visibles = Items.Cast<ISSIHierarchicalItem>().Where(x => x.IsVisible).ToArray();
                EmptyRowsTopMargin = new Thickness(1, EmptyRowHeight * visibles.Count(), 1, 0);
            }
        }
        #endregion HierarichalSupport

        /// <summary>
        /// ItemsSource changes are caught here by property name to refresh ViewModelProperties.
        /// </summary>
        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);
            if (e.Property.Name == nameof(ItemsSource))
            {
                RefreshColumns();
            }
        }

        /// <summary>
        /// Retries the filler-row setup after each render until EmptyRows exists, covering a Loaded
        /// that came before the template produced its parts.
        /// </summary>
        protected override void OnRender(DrawingContext drawingContext)
        {
            base.OnRender(drawingContext);
            if (!DesignerProperties.GetIsInDesignMode(this))
            {
                if (EmptyRows == null)
                {
                    HandleEmptyRows(this);
                }
            }
        }

        /// <summary>
        /// Enums are rejected first because Type.GetTypeCode reports their underlying integer code.
        /// Char, Boolean, DateTime and nullable numbers (TypeCode.Object) count as not numeric: int
        /// gives true, int? gives false.
        /// </summary>
        public bool IsNumericType(Type type)
        {
            if (type.IsEnum == true) return false;

            switch (Type.GetTypeCode(type))
            {
                case TypeCode.Byte:
                case TypeCode.SByte:
                case TypeCode.UInt16:
                case TypeCode.UInt32:
                case TypeCode.UInt64:
                case TypeCode.Int16:
                case TypeCode.Int32:
                case TypeCode.Int64:
                case TypeCode.Decimal:
                case TypeCode.Double:
                case TypeCode.Single:
                    return true;

                default:
                    return false;
            }
        }

        #region FilteringSupport
        public static readonly DependencyProperty IsFilterPopupOpenProperty =
                  DependencyProperty.Register("IsFilterPopupOpen", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(false));

        private DelegateCommand<DataGridColumnHeader> showFiltertingPopUpCommand;

        public DelegateCommand<DataGridColumnHeader> ShowFiltertingPopUpCommand
        {
            get
            {
                return showFiltertingPopUpCommand ?? (showFiltertingPopUpCommand = new DelegateCommand<DataGridColumnHeader>(ExecuteShowFiltertingPopUpCommand, CanExecuteShowFiltertingPopUpCommand));
            }
        }

        /// <summary>
        /// One Select All entry reused by every popup. It is always the first entry, its IsChecked
        /// drives all others through SpecialItem_PropertyChanged, and it keeps its IsChecked
        /// between popups.
        /// </summary>
        private FilterableColumnHeaderItem SelectAllItem = new FilterableColumnHeaderItem(null);
        /// <summary>
        /// Checked values per column, keyed by SortMemberPath, or by the header text when
        /// SortMemberPath is blank. Entries outlive the popup, restore the check marks when it
        /// reopens, and are all applied together by applyFilters.
        /// </summary>
        private Dictionary<string, string[]> Filters = new Dictionary<string, string[]>();

        /// <summary>
        /// Rebuilds the popup list for the clicked column. The new collection is assigned before
        /// the null checks, so a missing source or header still yields an empty list. The column
        /// key is matched against the element type's properties through Reflection.GetName, and no
        /// match throws. Only items whose IsVisible is true contribute, so values hidden by other
        /// columns' filters are not offered.
        /// </summary>
        private void ExecuteShowFiltertingPopUpCommand(DataGridColumnHeader parameter)
        {
            FilertableColumnHeaderItems = new ObservableCollection<FilterableColumnHeaderItem>();
            if (ItemsSource == null)
                return;

            if (parameter == null)
                return;

            IsThereAFilter = false;

            var currentColHeader = string.IsNullOrWhiteSpace(parameter.Column.SortMemberPath.ToString()) ? parameter.Column.Header.ToString() : parameter.Column.SortMemberPath.ToString();
            PropertyInfo boundProperty = null;
            var itemsSourceType = ItemsSource.GetType();
            Type objType = null;
            if (itemsSourceType.IsGenericType && typeof(IEnumerable<>).MakeGenericType(itemsSourceType.GenericTypeArguments[0]).IsAssignableFrom(itemsSourceType))
            {
                objType = itemsSourceType.GenericTypeArguments[0];
                boundProperty = (objType.GetProperties())?.FirstOrDefault(x => Reflection.GetName(x).Equals(currentColHeader));
                if (boundProperty == null)
                {
                    throw new Exception("Cannot match column header with bound property name [Type " + objType.Name + "]. Col: " + parameter.Column.Header?.ToString());

                }
            }

            SelectAllItem.Name = "(Select All)";
            if (FilertableColumnHeaderItems.FirstOrDefault(x => x == SelectAllItem) == null)
            {
                FilertableColumnHeaderItems.Add(SelectAllItem);
            }

            Exception reflectionIssue = null;
            // Items are read through dynamic; an item that lacks IsVisible or fails during
            // conversion is caught on its own and skipped, with the exception kept in
            // reflectionIssue.
            ItemsSource.Cast<dynamic>().ToList().ForEach(x =>
            {
                if (x == null) return;

                try
                {
                    PropertyInfo[] itemProperties = x.GetType().GetProperties();
                    var isVisibleProperty = itemProperties.FirstOrDefault(j => j.Name.Equals(nameof(ISSIHierarchicalItem.IsVisible)));
                    if (isVisibleProperty == null)
                    {
                        throw new NotImplementedException("IsVisible is not implemented in " + objType.Name);
                    }

                    if (!(bool)isVisibleProperty.GetValue(x))
                    {
                        return;
                    }

                    FilterableColumnHeaderItem item = new FilterableColumnHeaderItem(boundProperty);
                    object source = boundProperty.GetValue(x);

                    // Entry text is the value's ToString, replaced by Helper.ToString2 for an enum
                    // when that is not blank.
                    var name = source?.ToString();

                    item.Name = name?.ToString();

                    if (source is Enum)
                    {
                        var desc = Helper.ToString2(source);
                        if (!string.IsNullOrWhiteSpace(desc))
                        {
                            name = desc;
                        }
                        item.Name = name?.ToString();
                    }

                    // For a custom column with a converter, the entry shows the converted text,
                    // which is what applyFilters computes for the same column when it compares.
                    var col = parameter.Column as BRASATECDataGridCustomColumn;
                    if (col != null)
                    {
                        var b = col.Binding as Binding;
                        if (col.CellTemplate == null && b == null)
                            throw new Exception("You must provide a binding if you're not using a cell template header= " + col.Header?.ToString() + ".");
                        if (b != null && b.Converter != null)
                        {
                            var convertedVal = b.Converter.Convert(source,
                                                                               boundProperty.PropertyType,
                                                                               b.ConverterParameter,
                                                                               CultureInfo.CurrentCulture);
                            item.Name = convertedVal.ToString();
                        }
                    }
                    else
                    {
                        item.Name = name?.ToString();
                    }

                    // Null values are not listed. Duplicates are found by comparing existing Names
                    // with name, the text before any converter ran, so the first item with a given
                    // value keeps its place.
                    if (source == null)
                        return;
                    if (name == null)
                        return;
                    if (FilertableColumnHeaderItems.FirstOrDefault(xj => xj.Name.Equals(name)) == null)
                    {
                        FilertableColumnHeaderItems.Add(item);
                    }
                }
                catch (Exception ex)
                {
                    reflectionIssue = ex;
                }
            });

            if (SelectAllItem != null)
            {
                SelectAllItem.PropertyChanged -= SpecialItem_PropertyChanged;
                SelectAllItem.PropertyChanged += SpecialItem_PropertyChanged;
            }

            //----------------------------------------------
            //SETTING PREVIOUSLY SELECTED CHECKBOXES ON CLOSE PART I (PREFILTER)
            string[] outter = null;
            // Restores the last applied selection for this column: each entry is checked only if
            // its Name is stored. Select All comes first, so if its state changes, its handler
            // resets every entry, and the loop then sets each remaining entry to its stored state.
            // Without a stored filter, Select All keeps its previous state.
            if (Filters.TryGetValue(currentColHeader, out outter))
            {
                foreach (var colHeaderItem in FilertableColumnHeaderItems)
                {
                    if (outter.Contains(colHeaderItem.Name))
                    {
                        colHeaderItem.IsChecked = true;
                    }
                    else
                    {
                        colHeaderItem.IsChecked = false;
                    }
                }
            }
            //----------------------------------------------
        }

        /// <summary>
        /// Handles the "Select All" menu.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SpecialItem_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Any IsChecked change on Select All copies the new state to every entry, itself
            // included.
            if (e.PropertyName.Equals(nameof(FilterableColumnHeaderItem.IsChecked)))
            {
                if ((sender as FilterableColumnHeaderItem).IsChecked)
                {
                    foreach (var item in FilertableColumnHeaderItems)
                    {
                        if (item != null)
                        {
                            item.IsChecked = true;
                        }
                    }
                }
                else
                {
                    foreach (var item in FilertableColumnHeaderItems)
                    {
                        if (item != null)
                        {
                            item.IsChecked = false;
                        }
                    }
                }
            }
        }

        public bool IsFilterPopupOpen { get => (bool)GetValue(IsFilterPopupOpenProperty); set => SetValue(IsFilterPopupOpenProperty, value); }

        private bool CanExecuteShowFiltertingPopUpCommand(DataGridColumnHeader parameter)
        {
            return true;
        }

        /// <summary>
        /// Search text for the filter popup; each change runs OnFilterChanged.
        /// </summary>
        public string Filter { get => (string)GetValue(FilterProperty); set => SetValue(FilterProperty, value); }
        public static readonly DependencyProperty FilterProperty =
                  DependencyProperty.Register("Filter", typeof(string), typeof(SSIDataGrid), new PropertyMetadata(string.Empty, OnFilterChanged));

        /// <summary>
        /// Filters the popup entries by search text: an entry is visible when its Name contains the
        /// text, compared ordinally and case-sensitively, and entries with blank names stay
        /// visible. Example: "an" shows "Banana" but hides "ANT". An empty text matches every name,
        /// and nothing happens while AllowFiltering is false.
        /// </summary>
        private static void OnFilterChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            SSIDataGrid obj = d as SSIDataGrid;
            if (obj.AllowFiltering == false) return;

            var val = (e.NewValue);
            if (val != null)
            {
                var val1 = val.ToString();
                foreach (var item in obj.FilertableColumnHeaderItems)
                {
                    if (item.Name.Contains(val1))
                    {
                        item.Visible = true;
                    }
                    else
                    {
                        item.Visible = false;
                    }
                    if (string.IsNullOrWhiteSpace(item.Name))
                    {
                        item.Visible = true;
                    }
                }
            }
        }

        private DelegateCommand<DataGridColumnHeader> sortAscendingCommand;

        public DelegateCommand<DataGridColumnHeader> SortAscendingCommand
        {
            get
            {
                return sortAscendingCommand ?? (sortAscendingCommand = new DelegateCommand<DataGridColumnHeader>(ExecuteAscendingSortCommand, CanExecuteAscendingSortCommand));
            }
        }

        /// <summary>
        /// Sorts ascending by the property whose name equals the column header text, and returns
        /// while the default view is adding or editing an item. Existing sort descriptions are
        /// cleared before the name is resolved, so a header that matches no property leaves the
        /// view unsorted. applySortDirection then moves the header arrow to this column alone.
        /// </summary>
        private void ExecuteAscendingSortCommand(DataGridColumnHeader parameter)
        {
            if (ItemsSource == null)
                return;

            var currSource = System.Windows.Data.CollectionViewSource.GetDefaultView(ItemsSource) as ListCollectionView;
            if (currSource.IsAddingNew || currSource.IsEditingItem) return;
            var colName = parameter.Column;
            Items.SortDescriptions.Clear();
            var propertyName = getSortPropertyName(colName);

            if (string.IsNullOrWhiteSpace(propertyName))
                return;
            Items.SortDescriptions.Add(new SortDescription(propertyName, ListSortDirection.Ascending));
            applySortDirection(colName, ListSortDirection.Ascending);
            Items.Refresh();
        }

        private bool CanExecuteAscendingSortCommand(DataGridColumnHeader parameter)
        {
            return true;
        }

        private DelegateCommand<DataGridColumnHeader> sortDescendingCommand;

        public DelegateCommand<DataGridColumnHeader> SortDescendingCommand
        {
            get
            {
                return sortDescendingCommand ?? (sortDescendingCommand = new DelegateCommand<DataGridColumnHeader>(ExecuteDescendingSortCommand, CanExecuteDescendingSortCommand));
            }
        }

        /// <summary>
        /// Same steps as ExecuteAscendingSortCommand, with ListSortDirection.Descending.
        /// </summary>
        private void ExecuteDescendingSortCommand(DataGridColumnHeader parameter)
        {
            if (ItemsSource == null)
                return;

            var currSource = System.Windows.Data.CollectionViewSource.GetDefaultView(ItemsSource) as ListCollectionView;
            if (currSource.IsAddingNew || currSource.IsEditingItem) return;

            var colName = parameter.Column;
            Items.SortDescriptions.Clear();
            var propertyName = getSortPropertyName(colName);
            if (string.IsNullOrWhiteSpace(propertyName))
                return;
            Items.SortDescriptions.Add(new SortDescription(propertyName, ListSortDirection.Descending));
            applySortDirection(colName, ListSortDirection.Descending);
            Items.Refresh();
        }

        private bool CanExecuteDescendingSortCommand(DataGridColumnHeader parameter)
        {
            return true;
        }

        /// <summary>
        /// Works only for an ObservableCollection&lt;T&gt; source, comparing Header.ToString() with
        /// each property name of T exactly and case-sensitively; SortMemberPath is not consulted.
        /// Header "Name" matches a Name property, while header "Full name" gives an empty string
        /// and so no sort.
        /// </summary>
        private string getSortPropertyName(DataGridColumn col)
        {
            var itemsSourceType = ItemsSource.GetType();
            PropertyInfo[] propertyInfo =  null;
            if (itemsSourceType.IsGenericType && itemsSourceType.GetGenericTypeDefinition().IsAssignableFrom(typeof(ObservableCollection<>)))
            {
                propertyInfo = itemsSourceType.GenericTypeArguments[0].GetProperties();
            }

            if (propertyInfo == null)
            {
                return string.Empty;
            }

            var realProp = propertyInfo.ToList().FirstOrDefault(x => col.Header.ToString().Equals(x.Name));
            if (realProp == null)
            {
                return string.Empty;
            }

            return realProp.Name;
        }

        /// <summary>
        /// Clears every column's arrow before setting this one, so only one column shows a sort
        /// direction.
        /// </summary>
        private void applySortDirection(DataGridColumn col, ListSortDirection listSortDirection)
        {
            foreach (var s in Columns)
            {
                s.SortDirection = null;
            }
            col.SortDirection = listSortDirection;
        }

        private DelegateCommand<DataGridColumnHeader> applyFilterCommand;

        public DelegateCommand<DataGridColumnHeader> ApplyFilterCommand
        {
            get
            {
                return applyFilterCommand ?? (applyFilterCommand = new DelegateCommand<DataGridColumnHeader>(ExecuteapplyFilterCommand, CanExecuteapplyFilterCommand));
            }
        }

        /// <summary>
        /// Stores the checked entry names under the column key, "(Select All)" included when it is
        /// checked. It then marks the header as filtered, reapplies every stored filter and
        /// unchecks the filter button. Does nothing on hierarchical grids.
        /// </summary>
        private void ExecuteapplyFilterCommand(DataGridColumnHeader parameter)
        {
            if (IsHierarchical)
                return;
            string col_name = string.IsNullOrWhiteSpace(parameter.Column.SortMemberPath.ToString()) ? parameter.Column.Header.ToString() : parameter.Column.SortMemberPath.ToString();
            string[] filters = null;
            bool isNew = !Filters.TryGetValue(col_name, out filters);

            var filters1 = FilertableColumnHeaderItems.Where(x => x.IsChecked).Select(x => x.Name).ToArray();
            // With nothing checked it returns before storing, so the previous filter for the
            // column and the header flag stay as they were.
            if (filters1.Length == 0) return;
            if (isNew)
            {
                Filters.Add(col_name, filters1);
            }
            else
            {
                Filters[col_name] = filters1;
            }

            BRASATECDataGridColumnHeaderHelper.SetFilterApplied(parameter, true);
            applyFilters(parameter);

            if (filterButton != null)
                filterButton.IsChecked = false;
        }

        /// <summary>
        /// First sets IsVisible on every source item: true when no filters are stored, false
        /// otherwise. Each stored filter then checks the items still in processingData; matches are
        /// made visible, and misses are hidden and dropped, so an item ends visible only when it
        /// passes every filter. Example with Color=[Red] and Size=[L]: Red/L ends visible, Red/M is
        /// hidden by the Size pass, and Blue/L is hidden by the Color pass and not checked again.
        /// Items must implement ISSIFilterableItem, and each key must name a property of the item,
        /// since First throws otherwise.
        /// </summary>
        private void applyFilters(DataGridColumnHeader parameter)
        {
            PropertyInfo isVisibleProperty = null;

            foreach (var item in ItemsSource)
            {
                isVisibleProperty = item.GetType().GetProperties().First(x => x.Name.Equals(nameof(ISSIHierarchicalItem.IsVisible)));
                if (Filters.Count == 0)
                {
                    isVisibleProperty.SetValue(item, true);
                }
                else
                {
                    isVisibleProperty.SetValue(item, false);
                }

                if (isVisibleProperty == null)
                {
                    throw new Exception("This bound type must contain a bindable property called " + nameof(ISSIHierarchicalItem.IsVisible) + " of type boolean");
                }
            }

            var passingData = ItemsSource.Cast<ISSIFilterableItem>();
            // A working copy, so items can be dropped between filters without touching
            // ItemsSource.
            var processingData = new List<ISSIFilterableItem>();
            var toRemove = new List<ISSIFilterableItem>();

            processingData.AddRange(passingData);
            foreach (var filter in Filters)
            {
                toRemove.Clear();
                string colName = filter.Key;
                string[] values = filter.Value;
                if (passingData != null)
                {
                    foreach (var item in processingData)
                    {
                        isVisibleProperty = item.GetType().GetProperties().First(x => x.Name.Equals(nameof(ISSIHierarchicalItem.IsVisible)));
                        var reflType = item.GetType().GetProperties().First(x => x.Name.Equals(colName));
                        var source = reflType.GetValue(item);

                        var name = source?.ToString();

                        if (source is Enum)
                        {
                            var desc = Helper.ToString2(source);
                            if (!string.IsNullOrWhiteSpace(desc))
                            {
                                name = desc;
                            }
                        }

                        // The converter used here belongs to the column of this stored filter,
                        // found by the same key the filter is stored under.
                        var col = Columns.FirstOrDefault(x => colName.Equals(string.IsNullOrWhiteSpace(x.SortMemberPath) ? x.Header?.ToString() : x.SortMemberPath)) as BRASATECDataGridCustomColumn;
                        if (col != null)
                        {
                            var b = col.Binding as Binding;
                            if (col.CellTemplate == null && b == null)
                                throw new Exception("You must provide a binding if you're not using a cell template header= " + col.Header?.ToString() + ".");

                            if (b != null && b.Converter != null)
                            {
                                var convertedVal = b.Converter.Convert(source,
                                                                                   reflType.PropertyType,
                                                                                   b.ConverterParameter,
                                                                                   CultureInfo.CurrentCulture);
                                name = convertedVal.ToString();
                            }
                        }

                        // A row matches when its value equals, ignoring case, one of the selected
                        // values.
                        if (values.Any(x => string.Equals(x, name, StringComparison.OrdinalIgnoreCase)))
                        {
                            isVisibleProperty.SetValue(item, true);
                        }
                        else
                        {
                            toRemove.Add(item);
                            isVisibleProperty.SetValue(item, false);
                        }
                    }
                }
                foreach (var remover in toRemove)
                {
                    processingData.Remove(remover);
                }
            }
        }

        private bool CanExecuteapplyFilterCommand(DataGridColumnHeader parameter)
        {
            return true;
        }

        private DelegateCommand<DataGridColumnHeader> clearFilterCommand;

        public DelegateCommand<DataGridColumnHeader> ClearFilterCommand
        {
            get
            {
                return clearFilterCommand ?? (clearFilterCommand = new DelegateCommand<DataGridColumnHeader>(ExecuteClearFilterCommand));
            }
        }

        /// <summary>
        /// Removes the column's stored filter, unchecks and shows every popup entry, clears the
        /// header flag and reruns applyFilters. That makes every item visible when no filter
        /// remains and otherwise reapplies the remaining filters.
        /// </summary>
        private void ExecuteClearFilterCommand(DataGridColumnHeader parameter)
        {
            string col_name = string.IsNullOrWhiteSpace(parameter.Column.SortMemberPath.ToString()) ? parameter.Column.Header.ToString() : parameter.Column.SortMemberPath.ToString();
            string[] filters = null;
            if (Filters.TryGetValue(col_name, out filters))
            {
                Filters.Remove(col_name);
            }

            foreach (var item in FilertableColumnHeaderItems)
            {
                item.IsChecked = false;
                item.Visible = true;
            }
            BRASATECDataGridColumnHeaderHelper.SetFilterApplied(parameter, false);

            applyFilters(parameter);

            if (filterButton != null)
                filterButton.IsChecked = false;
        }

        #endregion FilteringSupport
    }
}
