/*
 * A DataGrid column that builds its display and editing elements from the type of the property its
 * Binding path points to, resolved by reflection against the owning SSIDataGrid. GenerateElement
 * and GenerateEditingElement first check their preconditions. They then call
 * InitializeCellProperties, which walks the dotted path and fills the shared BindableProperty,
 * ViewModelPropertyBinding and ThemePropertyBinding fields. The property type then selects a text
 * block, text box, check box, date picker or combo box, and the result is stored in the shared
 * Control field. For bool columns the header can become a check box that writes its state to every
 * item. A combo box in the header template records its selection in the grid's MappingDictionary.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.BRASATECDataGridModels;

namespace CyraVik.WPF.Extended
{
    public class BRASATECDataGridCustomColumn : DataGridBoundColumn
    {
        #region Fields

        /// <summary>
        /// Holds the property resolved from the last segment of the Binding path. Its type picks
        /// the generated control, and the header check box reads and writes it on every item. When
        /// it stays null, both generators throw with the path name.
        /// </summary>
        protected PropertyInfo BindableProperty;
        /// <summary>
        /// Holds the element from the most recent generation, so each cell generation overwrites
        /// it. The deferred Focus call in GenerateEditingElement reads this field when it runs, not
        /// when it is queued.
        /// </summary>
        protected FrameworkElement Control;
        /// <summary>
        /// Left padding of 1 for editing text boxes, compared with 3 for display text blocks, so
        /// text shifts slightly when a cell enters edit mode.
        /// </summary>
        protected Thickness EditingPadding = new Thickness(1, 0, 0, 0);
        /// <summary>
        /// The ToString of the last item picked in the header mapping combo box. It is restored
        /// onto MappingComboBox when that box is found.
        /// </summary>
        protected string SelectedMappingItem;
        protected Thickness TextBlockPadding = new Thickness(3, 0, 0, 0);
        /// <summary>
        /// Binds a control's Theme to the owning grid's Theme. It is rebuilt on every call to
        /// InitializeCellProperties.
        /// </summary>
        protected Binding ThemePropertyBinding;
        /// <summary>
        /// Binds to the last path segment, with the object reached by the path walk as source. The
        /// enum editing branch replaces it with a binding to the enum's values until
        /// InitializeCellProperties runs again.
        /// </summary>
        protected Binding ViewModelPropertyBinding;
        /// <summary>
        /// Found by name in the column header's template by InitializeMappingComboBox, and then
        /// kept, so the lookup happens only once.
        /// </summary>
        public BRASATECComboBox MappingComboBox;
        /// <summary>
        /// The header check box for bool columns. It is created once in AdjustCheckboxHeader and
        /// reused on later calls.
        /// </summary>
        private SSICheckBox checkbox;

        #endregion

        #region Properties

        /// <summary>
        /// Copied onto the display text block in the string and numeric branch of GenerateElement.
        /// It replaces the CharacterEllipsis set by CreateTextBlock, so the default None turns
        /// trimming off there.
        /// </summary>
        public TextTrimming TextTrimming
        {
            get { return (TextTrimming)GetValue(TextTrimmingProperty); }
            set { SetValue(TextTrimmingProperty, value); }
        }

        public static readonly DependencyProperty TextTrimmingProperty =
        DependencyProperty.Register("TextTrimming", typeof(TextTrimming), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(TextTrimming.None));

        /// <summary>
        /// Copied onto the display text block in the string and numeric branch before the common
        /// height and alignment are applied.
        /// </summary>
        public VerticalAlignment VerticalContentAlignment
        {
            get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); }
            set { SetValue(VerticalContentAlignmentProperty, value); }
        }

        public static readonly DependencyProperty VerticalContentAlignmentProperty =
        DependencyProperty.Register("VerticalContentAlignment", typeof(VerticalAlignment), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(VerticalAlignment.Center));

        #endregion

        #region Constructors

        /// <summary>
        /// Stores the binding, then clears CellStyle only if the column already has a hierarchical
        /// SSIDataGrid owner at this point.
        /// </summary>
        public BRASATECDataGridCustomColumn(BindingBase binding)
        {
            Binding = binding;
            if (DataGridOwner != null && (DataGridOwner as SSIDataGrid).IsHierarchical)
            {
                CellStyle = null;
            }

            // The OS check runs once here. The result later decides the Windows11Style of the
            // generated check boxes and combo boxes.
            IsWindow11 = SSIWindow.IsOSWindows11();
        }

        public BRASATECDataGridCustomColumn()
        {
            IsWindow11 = SSIWindow.IsOSWindows11();
        }

        #endregion

        #region Properties

        public bool AllowFiltering
        {
            get { return (bool)GetValue(AllowFilteringProperty); }
            set { SetValue(AllowFilteringProperty, value); }
        }

        /// <summary>
        /// Defaults to true.
        /// </summary>
        public static readonly DependencyProperty AllowFilteringProperty =
        DependencyProperty.Register("AllowFiltering", typeof(bool), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(true));

        #endregion

        #region Methods

        /// <summary>
        /// A depth-first search through the visual tree below parent. It returns the first
        /// DataGridColumnHeader whose Column is the given column, or null if none is realized yet.
        /// Every child is searched recursively before the next sibling.
        /// </summary>
        private DataGridColumnHeader GetDataGridColumnHeader(DataGridColumn column, DependencyObject parent)
        {
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);

                if (child is DataGridColumnHeader && (child as DataGridColumnHeader).Column == column)
                {
                    return child as DataGridColumnHeader;
                }
                else if (GetDataGridColumnHeader(column, child) is DataGridColumnHeader dataGridColumnHeader)
                {
                    return dataGridColumnHeader;
                }
            }

            return null;
        }

        /// <summary>
        /// Records the mapping chosen in the header combo box. A cleared selection is ignored. The
        /// key is the path of ViewModelPropertyBinding, which holds only the last segment: a column
        /// bound to Address.City with "Column A" picked stores ["City"] = "Column A". Any failure
        /// is rethrown as a new Exception carrying only the message.
        /// </summary>
        private void OnMappingComboBoxSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                BRASATECComboBox s = sender as BRASATECComboBox;
                if (s.SelectedItem == null)
                {
                    return;
                }

                // Without an SSIDataGrid owner, the selection is not recorded anywhere.
                SSIDataGrid brasatecDataGridOwner = DataGridOwner as SSIDataGrid;

                if (brasatecDataGridOwner != null)
                {
                    if (brasatecDataGridOwner.MappingDictionary == null)
                    {
                        throw new Exception("MappingDictionary is null");
                    }

                    Dictionary<string, string> mappingDic = brasatecDataGridOwner.MappingDictionary;

                    // SelectedMappingItem is kept so InitializeMappingComboBox can restore the
                    // choice on the header box.
                    SelectedMappingItem = s.SelectedItem.ToString();
                    string path = ViewModelPropertyBinding.Path.Path;

                    // Updates or adds, so each path keeps one entry: picking "A" and then "B"
                    // leaves the last choice, "B".
                    if (mappingDic.ContainsKey(path))
                    {
                        mappingDic[path] = SelectedMappingItem;
                    }
                    else
                    {
                        mappingDic.Add(path, SelectedMappingItem);
                    }
                }
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }

        #endregion

        #region CellTemplate Dependency Properties

        /// <summary>
        /// When set, it replaces all type-based display generation in GenerateElement.
        /// </summary>
        public DataTemplate CellTemplate
        {
            get { return (DataTemplate)GetValue(CellTemplateProperty); }
            set { SetValue(CellTemplateProperty, value); }
        }

        public static readonly DependencyProperty CellTemplateProperty =
        DependencyProperty.Register("CellTemplate", typeof(DataTemplate), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(null));

        /// <summary>
        /// When set, it replaces all type-based editing generation in GenerateEditingElement.
        /// </summary>
        public DataTemplate EditingCellTemplate
        {
            get { return (DataTemplate)GetValue(EditingCellTemplateProperty); }
            set { SetValue(EditingCellTemplateProperty, value); }
        }

        public static readonly DependencyProperty EditingCellTemplateProperty =
        DependencyProperty.Register("EditingCellTemplate", typeof(DataTemplate), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(null));

        #endregion

        #region Generators

        /// <summary>
        /// Set once by each constructor from the OS check.
        /// </summary>
        public bool IsWindow11 { get; private set; }

        /// <summary>
        /// Creates T through Activator, so T needs a public parameterless constructor. It then lets
        /// the callback configure the instance before storing it in Control.
        /// </summary>
        protected virtual void BindSystemTypeToCell<T>(Object dataItem, Action<T> formatDataInControl) where T : FrameworkElement
        {
            //Create control
            T typedControl = (T)Activator.CreateInstance(typeof(T));

            //Format data in the control.
            if (formatDataInControl != null)
            {
                formatDataInControl(typedControl);
            }
            Control = typedControl;
        }

        /// <summary>
        /// Preconditions for generating any cell: the column is owned by a BRASATECDataGrid, Binding
        /// is set, and the grid has an ItemsSource.
        /// </summary>
        protected void CatchExceptions(SSIDataGrid brasatecDataGridOwner)
        {
            // The owner is checked first, because the later ItemsSource check dereferences it.
            if (brasatecDataGridOwner == null)
            {
                throw new Exception("Column is not located in BRASATECDataGrid");
            }
            if (Binding == null)
            {
                throw new Exception("The binding property is missing");
            }
            if (brasatecDataGridOwner.ItemsSource == null)
            {
                throw new Exception("The items source of the BRASATECDataGrid is null.");
            }
        }

        /// <summary>
        /// Binds both the text and the tooltip to the same binding, so a trimmed value can still be
        /// read in full from the tooltip. Callers may override the CharacterEllipsis trimming set
        /// here.
        /// </summary>
        protected BRASATECTextBlock CreateTextBlock(Binding textBinding, Binding themeBinding)
        {
            BRASATECTextBlock control = new BRASATECTextBlock();
            control.SetBinding(TextBlock.TextProperty, textBinding);
            control.SetBinding(BRASATECTextBlock.ThemeProperty, themeBinding);
            control.SetBinding(FrameworkElement.ToolTipProperty, textBinding);
            control.TextTrimming = TextTrimming.CharacterEllipsis;
            return control;
        }

        /// <summary>
        /// Builds the edit-mode element. Errors are shown in a message box and null is returned,
        /// unlike GenerateElement, which lets them propagate. Only string, numeric, bool, DateTime,
        /// generic and enum properties are handled; any other type throws.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            try
            {
                //EditingCellTemplate takes priority
                if (EditingCellTemplate != null)
                {
                    //DataContext added to make sure the template has the same DataContext as the main cell.
                    ContentControl contentControl = new ContentControl() { Content = EditingCellTemplate.LoadContent() };
                    // The template content gets the row item as an explicit source, so its
                    // bindings resolve the same way as the display cell.
                    contentControl.SetBinding(FrameworkElement.DataContextProperty, new Binding() { Source = dataItem });
                    return contentControl;
                }

                //No EditingCellTemplate has been set.
                SSIDataGrid brasatecDataGridOwner = DataGridOwner as SSIDataGrid;

                //Trow exceptions if certain properties are null.
                CatchExceptions(brasatecDataGridOwner);

                //Initialize basic properties
                InitializeCellProperties(dataItem);

                //Assign control based on the binding property
                if (this.BindableProperty != null)
                {
                    // IsNumericType is asked of the grid, so the owner decides which types count
                    // as numeric and get a text box.
                    if (BindableProperty.PropertyType == typeof(string) || brasatecDataGridOwner.IsNumericType(BindableProperty.PropertyType))
                    {
                        // The text, theme and padding are set up for editing, and the caret is
                        // placed after the existing text.
                        Control = new BRASATECTextBox();
                        Control.SetBinding(TextBox.TextProperty, ViewModelPropertyBinding);
                        Control.SetBinding(BRASATECTextBox.ThemeProperty, ThemePropertyBinding);
                        (Control as BRASATECTextBox).SelectionStart = (Control as BRASATECTextBox).Text.Length;
                        (Control as BRASATECTextBox).Padding = (Thickness)EditingPadding;
                        (Control as BRASATECTextBox).BorderThickness = (Thickness)Application.Current.TryFindResource("CellTextBoxBorderThickness");
                        (Control as BRASATECTextBox).VerticalContentAlignment = VerticalAlignment.Center;
                    }
                    else if (BindableProperty.PropertyType == typeof(bool))
                    {
                        // Same check box setup as the display element, so toggling edits the bound
                        // bool directly.
                        Control = new SSICheckBox();

                        if (IsWindow11)
                        {
                            (Control as SSICheckBox).Windows11Style = true;
                        }

                        Control.IsHitTestVisible = true;
                        Control.HorizontalAlignment = HorizontalAlignment.Center;
                        Control.SetBinding(ToggleButton.IsCheckedProperty, ViewModelPropertyBinding);
                        Control.SetBinding(SSICheckBox.ThemeProperty, ThemePropertyBinding);
                        (Control as SSICheckBox).VerticalContentAlignment = VerticalAlignment.Center;
                        (Control as SSICheckBox).HorizontalAlignment = HorizontalAlignment.Stretch;
                    }
                    else if (BindableProperty.PropertyType == typeof(DateTime))
                    {
                        // DateTime values are shown as text in display mode but edited with this
                        // up-down control bound to Value.
                        Control = new SSIDateTimeUpDown();
                        Control.IsHitTestVisible = true;
                        Control.HorizontalAlignment = HorizontalAlignment.Stretch;
                        Control.SetBinding(Xceed.Wpf.Toolkit.DateTimeUpDown.ValueProperty, ViewModelPropertyBinding);
                        Control.SetBinding(SSIDateTimeUpDown.ThemeProperty, ThemePropertyBinding);
                        (Control as SSIDateTimeUpDown).VerticalContentAlignment = VerticalAlignment.Center;
                    }
                    else if (BindableProperty.PropertyType.IsGenericType)
                    {
                        // Generic properties, such as a list, are treated as the choice list.
                        // ClipboardContentBinding names the member on the row item that holds the
                        // selected entry, so it must be set.
                        if (ClipboardContentBinding == null)
                        {
                            throw new Exception("The ClipboardContentBinding property is missing");
                        }

                        // Its source is the row item itself, not the object reached by the path
                        // walk. For example, Options (a List<string>) feeds ItemsSource, and a
                        // ClipboardContentBinding path of "Selected" reads and writes
                        // dataItem.Selected.
                        var dyanBinding = new Binding(((Binding)ClipboardContentBinding).Path.Path) { Source = dataItem };
                        Control = new BRASATECComboBox();

                        if (IsWindow11)
                        {
                            (Control as BRASATECComboBox).Windows11Style = true;
                        }

                        Control.SetBinding(ItemsControl.ItemsSourceProperty, ViewModelPropertyBinding);
                        Control.SetBinding(BRASATECComboBox.ThemeProperty, ThemePropertyBinding);
                        Control.SetBinding(Selector.SelectedItemProperty, dyanBinding);
                        (Control as BRASATECComboBox).VerticalContentAlignment = VerticalAlignment.Center;
                    }
                    else if (BindableProperty.PropertyType.IsEnum)
                    {
                        // The selection binds to the full Binding path on the row item, with
                        // descriptions produced by EnumToDescriptionConverter. The item list
                        // becomes every value of the enum type from Enum.GetValues.
                        Binding comboBoxSelc = new Binding(((Binding)Binding).Path.Path) { Source = dataItem };
                        comboBoxSelc.Converter = new EnumToDescriptionConverter();
                        ViewModelPropertyBinding = new Binding();
                        ViewModelPropertyBinding.Source = Enum.GetValues(BindableProperty.PropertyType);
                        Control = new BRASATECComboBox();

                        if (IsWindow11)
                        {
                            (Control as BRASATECComboBox).Windows11Style = true;
                        }

                        Control.SetBinding(ItemsControl.ItemsSourceProperty, ViewModelPropertyBinding);
                        Control.SetBinding(BRASATECComboBox.ThemeProperty, ThemePropertyBinding);
                        // Text and SelectedItem share the same converted binding.
                        Control.SetBinding(ComboBox.TextProperty, comboBoxSelc);
                        Control.SetBinding(Selector.SelectedItemProperty, comboBoxSelc);
                        (Control as BRASATECComboBox).VerticalContentAlignment = VerticalAlignment.Center;
                    }
                    else
                    {
                        // Thrown for unsupported types, caught below, and shown in a message box.
                        throw new Exception(string.Format("The column does not contain definition for the type {0}", BindableProperty.PropertyType));
                    }

                    // The height comes from the grid's ControlHeight, which applies to every
                    // branch above.
                    Control.Height = brasatecDataGridOwner.ControlHeight;
                    Control.VerticalAlignment = VerticalAlignment.Center;
                }
                else
                {
                    // Reached when the path walk and the fallback lookup both failed. The path,
                    // when present, is put into the error message.
                    string bindingPropertyName = string.Empty;

                    if (((Binding)Binding).Path == null)
                    {
                        throw new Exception("Provided binding property does not exist.");
                    }

                    bindingPropertyName = ((Binding)Binding).Path.Path;
                    throw new Exception("Provided binding property " + bindingPropertyName + " does not exist.");
                }

                //Selects the content of the textbox in the GridCell for editing.
                _ = Dispatcher.BeginInvoke(DispatcherPriority.Input, new Action(() => { Control.Focus(); }));

                // The Focus call queued above runs at Input priority after this element is
                // returned and placed in the cell. A text box can then receive the editing
                // keystroke.
                return Control;
            }
            catch (Exception ex)
            {
                // Editing-element errors surface here rather than to the caller, and a null
                // element is returned.
                MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
            }

            return null;
        }

        //A custom element containing a control bound to one of the ViewModels in the DataGrid' Items.
        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            // Builds the display element. The steps are: honour CellTemplate, check preconditions
            // and resolve the path, subscribe to ItemsSource changes, then pick a control from the
            // property type. Unlike the editing path, types without a case fall back to a text
            // block driven by ClipboardContentBinding.
            try
            {
                //CellTemplate takes priority
                if (CellTemplate != null)
                {
                    //DataContext added to make sure the template has the same DataContext as the main cell.
                    ContentControl contentControl = new ContentControl() { Content = CellTemplate.LoadContent() };
                    // Gives the template the row item as DataContext, as in the editing template.
                    contentControl.SetBinding(FrameworkElement.DataContextProperty, new Binding() { Source = dataItem });
                    return contentControl;
                }

                //No Celltemplate has been set.
                SSIDataGrid brasatecDataGridOwner = DataGridOwner as SSIDataGrid;
                // Throws when the owner, Binding or ItemsSource is missing. The exception is
                // rethrown to the caller below.
                InitializeColumn(brasatecDataGridOwner, dataItem);

                if (brasatecDataGridOwner != null)
                {
                    // Runs for every generated cell. The handler is removed before it is added, so
                    // the grid keeps one recheckedAllItems subscription per column however many
                    // cells are built.
                    System.ComponentModel.DependencyPropertyDescriptor dpd = System.ComponentModel.DependencyPropertyDescriptor.FromProperty(DataGrid.ItemsSourceProperty, typeof(DataGrid));
                    if (dpd != null)
                    {
                        dpd.RemoveValueChanged(brasatecDataGridOwner, recheckedAllItems);
                        dpd.AddValueChanged(brasatecDataGridOwner, recheckedAllItems);
                    }
                }

                if (BindableProperty != null)
                {
                    // Strings, ints, DateTimes and the grid's numeric types all display as a text
                    // block.
                    if (BindableProperty.PropertyType == typeof(string) || BindableProperty.PropertyType == typeof(int) ||
                        BindableProperty.PropertyType == typeof(DateTime) || brasatecDataGridOwner.IsNumericType(BindableProperty.PropertyType))
                    {
                        // Declared outside the branch so the click handler below can capture it.
                        MoreInformationLinkAttribute att;

                        Control = CreateTextBlock(ViewModelPropertyBinding, ThemePropertyBinding);

                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;
                        (Control as BRASATECTextBlock).TextTrimming = TextTrimming;
                        (Control as BRASATECTextBlock).VerticalAlignment = VerticalContentAlignment;


                        // The strike bindings are added only if Strike is true when the cell is
                        // built. With no Source, their "Strike" path resolves against the
                        // element's inherited DataContext.
                        if (dataItem is IStrikeable strikeable && strikeable.Strike)
                        {
                            //Update the TextDecorations property.
                            Binding textDecorations = new Binding("Strike");
                            textDecorations.Converter = new BoolToStrikeStyleConverter();
                            (Control as BRASATECTextBlock).SetBinding(TextBlock.TextDecorationsProperty, textDecorations);

                            //Update the Foreground property.
                            Binding foreground = new Binding("Strike");
                            foreground.Converter = new BoolToStrikeColorStyleConverter();
                            (Control as BRASATECTextBlock).SetBinding(TextBlock.ForegroundProperty, foreground);
                        }

                        // When the item asks for condensed information and the property has
                        // MoreInformationLinkAttribute, the cell shows the attribute's placeholder
                        // as a hyperlink instead of the value. Assigning Text replaces the text
                        // binding set in CreateTextBlock.
                        if (dataItem is IMoreInformationLink moreInfoCapable && moreInfoCapable.CondenseInformation)
                        {
                            bool mightHaveMoreInfo = false;
                            att = BindableProperty.GetCustomAttribute<MoreInformationLinkAttribute>();
                            if (moreInfoCapable != null) { mightHaveMoreInfo = att != null; }

                            if (mightHaveMoreInfo)
                            {
                                (Control as BRASATECTextBlock).Text = att.MoreDetailsPlaceHolder;
                                (Control as BRASATECTextBlock).IsHyperlink = true;
                                // This makes the whole column read-only, not just this cell, and
                                // nothing here sets it back.
                                IsReadOnly = true;
                                (Control as BRASATECTextBlock).MouseLeftButtonUp += (object sender, MouseButtonEventArgs e) =>
                                {
                                    //Get the function to execute when clicking on the link, and execute it. This will show a dialog.
                                    if (att.Clicked != null)
                                    {
                                        // Clicking opens the attribute's dialog for this row only
                                        // if a Clicked action is present.
                                        att.ShowClickedDialog(moreInfoCapable);
                                    }
                                };
                                (Control as BRASATECTextBlock).ToolTip = att.ToolTip;
                            }
                        }
                        else
                        {
                            //Remove the tooltip temporarily, to make the layout code change it based on the DataGrid ActualWidth
                            try
                            {
                                // Clears the tooltip for blank string values. GetValue throws when
                                // BindableProperty belongs to a nested type that the row item is
                                // not an instance of; that case is ignored and the tooltip is
                                // kept.
                                object val = BindableProperty.GetValue(dataItem);
                                if (val is string && string.IsNullOrWhiteSpace(val.ToString()))
                                {
                                    (Control as BRASATECTextBlock).ToolTip = null;
                                }
                            }
                            catch (Exception)
                            {

                            }
                        }
                    }
                    else if (BindableProperty.PropertyType == typeof(bool))
                    {
                        // A bool property displays as a check box bound two-way through
                        // ViewModelPropertyBinding.
                        Control = new SSICheckBox();

                        if (IsWindow11)
                        {
                            (Control as SSICheckBox).Windows11Style = true;
                        }

                        Control.IsHitTestVisible = true;
                        Control.HorizontalAlignment = HorizontalAlignment.Center;
                        (Control as SSICheckBox).VerticalContentAlignment = VerticalAlignment.Center;
                        Control.SetBinding(ToggleButton.IsCheckedProperty, ViewModelPropertyBinding);
                        Control.SetBinding(SSICheckBox.ThemeProperty, ThemePropertyBinding);

                        // Passing null makes the header style follow the owner grid's current
                        // Theme.
                        HandleColHeaderWhenBoundToIsChecked(null);
                    }
                    else if (BindableProperty.PropertyType.IsGenericType)
                    {
                        // Generic properties display the selected entry rather than the
                        // collection, using the path and converter of ClipboardContentBinding.
                        if (ClipboardContentBinding == null)
                        {
                            throw new Exception("The ClipboardContentBinding property is missing");
                        }

                        //Information displayed in non-edit mode.
                        string path = ((Binding)ClipboardContentBinding).Path.Path;
                        Binding comboBoxSelc = new Binding(path) { Source = dataItem };
                        comboBoxSelc.Converter = ((Binding)ClipboardContentBinding).Converter;

                        Control = CreateTextBlock(comboBoxSelc, ThemePropertyBinding);

                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;
                        // Sorting uses the member that is actually displayed.
                        SortMemberPath = path;
                    }
                    else if (BindableProperty.PropertyType.IsEnum)
                    {
                        //Information displayed in non-edit mode.
                        string path = ((Binding)Binding).Path.Path;
                        // The text comes from the Binding path on the row item, but the converter
                        // is taken from ClipboardContentBinding, so that binding must be set for
                        // enum columns too.
                        Binding comboBoxSelc = new Binding(path) { Source = dataItem };
                        comboBoxSelc.Converter = ((Binding)ClipboardContentBinding).Converter;

                        Control = CreateTextBlock(comboBoxSelc, ThemePropertyBinding);

                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;
                        // Sorting follows the enum member's path on the row item.
                        SortMemberPath = path;

                        // Uses the same strike-through handling as the text branch above.
                        if (dataItem is IStrikeable strikeable && strikeable.Strike)
                        {
                            //Update the TextDecorations property.
                            Binding textDecorations = new Binding("Strike");
                            textDecorations.Converter = new BoolToStrikeStyleConverter();
                            (Control as BRASATECTextBlock).SetBinding(TextBlock.TextDecorationsProperty, textDecorations);

                            //Update the Foreground property.
                            Binding foreground = new Binding("Strike");
                            foreground.Converter = new BoolToStrikeColorStyleConverter();
                            (Control as BRASATECTextBlock).SetBinding(TextBlock.ForegroundProperty, foreground);
                        }
                    }
                    else
                    {
                        // Any other type displays as text through ClipboardContentBinding's path
                        // and converter, which therefore must be set.
                        string path = ((Binding)ClipboardContentBinding).Path.Path;
                        Binding comboBoxSelc = new Binding(path) { Source = dataItem };
                        comboBoxSelc.Converter = ((Binding)ClipboardContentBinding).Converter;

                        Control = CreateTextBlock(comboBoxSelc, ThemePropertyBinding);

                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;
                        SortMemberPath = path;
                    }

                    // Height and alignment are applied last, so they override any alignment set in
                    // the branches above.
                    Control.Height = brasatecDataGridOwner.ControlHeight;
                    Control.VerticalAlignment = VerticalAlignment.Center;
                }
                else
                {
                    // The display path reports an unresolved property the same way as the editing
                    // path.
                    string bindingPropertyName = string.Empty;

                    if (((Binding)Binding).Path == null)
                    {
                        throw new Exception("Provided binding property does not exist.");
                    }

                    bindingPropertyName = ((Binding)Binding).Path.Path;
                    throw new Exception("Provided binding property " + bindingPropertyName + " does not exist.");
                }

                return Control;
            }
            catch (Exception ex)
            {
                // Passes every failure on to the grid's cell generation.
                throw ex;
            }
        }

        #endregion

        #region HeaderControls

        /// <summary>
        /// Runs when the owner's ItemsSource changes. It scans items until the first false value,
        /// skipping items whose property cannot be read. The header box is only ever set to
        /// checked: [true, true] gives count 2 and checks it; [true, false] stops early and leaves
        /// it alone; an empty source gives count 0 and leaves it alone.
        /// </summary>
        void recheckedAllItems(object sender, EventArgs e)
        {
            bool allItemsChecked = true;
            IEnumerable collection = DataGridOwner.ItemsSource;

            //Do nothing when the ItemsSource is null.
            if (collection == null)
            {
                return;
            }

            int count = 0;

            foreach (var al in collection)
            {
                try
                {
                    // The count is incremented before the read, so items that throw still count
                    // toward the count > 0 condition.
                    count++;
                    if (!(bool)BindableProperty.GetValue(al))
                    {
                        allItemsChecked = false;
                        break;
                    }
                }
                catch (Exception)
                {
                    //We continue because some items inside the collection have not been initialized yet.
                    continue;
                }
            }

            if (allItemsChecked && count > 0 && checkbox is SSICheckBox)
            {
                checkbox.IsChecked = true;
            }
        }

        /// <summary>
        /// Default leaves the header as configured, Checkbox replaces it with a select-all check
        /// box, and Empty removes it.
        /// </summary>
        public enum CheckBoxColumnHeader_e
        {
            Default,
            Checkbox,
            Empty,
        }

        public CheckBoxColumnHeader_e CheckBoxColumnHeaderBehavior
        {
            get { return (CheckBoxColumnHeader_e)GetValue(CheckBoxColumnHeaderBehaviorProperty); }
            set { SetValue(CheckBoxColumnHeaderBehaviorProperty, value); }
        }

        /// <summary>
        /// Bool columns get the select-all header unless this is changed.
        /// </summary>
        public static readonly DependencyProperty CheckBoxColumnHeaderBehaviorProperty =
        DependencyProperty.Register("CheckBoxColumnHeaderBehavior", typeof(CheckBoxColumnHeader_e), typeof(BRASATECDataGridCustomColumn), new PropertyMetadata(CheckBoxColumnHeader_e.Checkbox));

        /// <summary>
        /// Gives bool columns a header style for the check box header. An explicit theme wins over
        /// the owner's Theme. Without either, or for non-bool columns, nothing changes.
        /// TryFindResource returns null for a missing key, and HeaderStyle is then cleared.
        /// </summary>
        public void HandleColHeaderWhenBoundToIsChecked(Theme_e? theme)
        {
            if (BindableProperty is null ||  BindableProperty.PropertyType != typeof(bool))
            {
                return;
            }
            
            // A placeholder that every branch which continues below overwrites.
            Theme_e selTheme = new Theme_e();

            if (theme != null)
            {
                selTheme = theme.Value;
            }
            else if (DataGridOwner is SSIDataGrid dgOwner)
            {
                selTheme = dgOwner.Theme;
            }
            else
            {
                // Without an explicit theme or a BRASATECDataGrid owner, the header style is left
                // as it is.
                return;
            }

            switch (selTheme)
            {
                case Theme_e.Light:
                case Theme_e.LightGreen:
                case Theme_e.LightOrange:
                    HeaderStyle = Application.Current.TryFindResource("DataGridColumnHeader.Light.ForIsCheckedOnly") as Style;
                    break;
                case Theme_e.Dark:
                case Theme_e.DarkOrange:
                // LightGreen2 is grouped with the dark themes and uses the dark header style.
                case Theme_e.LightGreen2:
                    HeaderStyle = Application.Current.TryFindResource("DataGridColumnHeader.Dark.ForIsCheckedOnly") as Style;
                    break;
                case Theme_e.Black:
                    HeaderStyle = Application.Current.TryFindResource("DataGridColumnHeader.Black.ForIsCheckedOnly") as Style;
                    break;
                // Any other theme keeps the current header style.
                default:
                    break;
            };
        }

        #endregion

        #region Initializers

        /// <summary>
        /// Walks the dotted Binding path against the row item. For "Address.City", "Address" is
        /// looked up in the grid's ViewModelProperties and its value read from the item. "City" is
        /// then found on that object's runtime type and becomes BindableProperty.
        /// ViewModelPropertyBinding becomes Binding("City") sourced from the Address object. A
        /// one-segment path sources the row item itself.
        /// </summary>
        protected void InitializeCellProperties(object dataItem)
        {
            string bindingPropertyName = string.Empty;

            // A missing path becomes an empty name, which splits into one empty segment that
            // matches no property.
            if (((Binding)Binding).Path == null)
            {
                bindingPropertyName = string.Empty;
            }
            else
            {
                bindingPropertyName = ((Binding)Binding).Path.Path;
            }

            string[] subProperties = bindingPropertyName.Split('.');
            SSIDataGrid brasatecDataGridOwner = DataGridOwner as SSIDataGrid;
            object currentItemSource = dataItem;
            PropertyInfo previousProp = null;

            foreach (string subProperty in subProperties)
            {
                // The position of the segment decides whether it is looked up on the grid or on
                // the object reached so far.
                int c = Array.IndexOf(subProperties, subProperty);

                PropertyInfo theProp;

                if (c == 0)
                {
                    // The first segment is looked up on the grid's declared item properties, not
                    // on the row item's runtime type.
                    theProp = brasatecDataGridOwner.ViewModelProperties.FirstOrDefault(i => i.Name == subProperty);
                }
                else
                {
                    // Later segments use the runtime type of the object reached. When that object
                    // is null, they use the declared type of the previous property.
                    Type type = currentItemSource != null ? currentItemSource.GetType() : previousProp.PropertyType;
                    theProp = type.GetProperties().FirstOrDefault(x => x.Name == subProperty);
                }

                if (theProp != null)
                {
                    // Only the last segment sets BindableProperty; earlier ones only advance the
                    // walk.
                    if (c == subProperties.Length - 1)
                    {
                        BindableProperty = theProp;
                        break;
                    }
                    else
                    {
                        // When the row item's type is named NamedObject, the source stays at the
                        // row item. Later segments are then looked up on its type.
                        previousProp = theProp;
                        //NamedObject type of object is not handling the nested structure, that is why this check is here.
                        if(dataItem.GetType().Name != "NamedObject")
                        {
                            // The value is read from the object reached so far. A null object
                            // stays null for the remaining segments.
                            currentItemSource = currentItemSource == null ? null : theProp.GetValue(currentItemSource);
                        }
                    }
                }
                else
                {
                    // An unresolved segment ends the walk, leaving the binding source at the last
                    // object reached.
                    break;
                }
            }

            // Binds only the last segment name against the object reached, because the earlier
            // segments were already walked above.
            ViewModelPropertyBinding = new Binding(subProperties.Last());
            ViewModelPropertyBinding.Source = currentItemSource;

            ThemePropertyBinding = new Binding("Theme");
            ThemePropertyBinding.Source = brasatecDataGridOwner;

            // As a fallback, the last segment is looked up directly among the grid's declared
            // properties.
            if (BindableProperty is null)
            {
                BindableProperty = brasatecDataGridOwner.ViewModelProperties.FirstOrDefault(i => i.Name == subProperties.Last());
            }

            //Generate an editing element again when the Binding property or Items source changes.
            Control = null;
            // Refreshes the header check box for bool columns now that BindableProperty is known.
            AdjustCheckboxHeader();
        }

        /// <summary>
        /// Sets up the header for bool columns. The header's checked state comes from the first
        /// item whose property can be read: [false, true] leaves it unchecked, while an empty or
        /// null ItemsSource leaves it checked.
        /// </summary>
        private void AdjustCheckboxHeader()
        {
            if (BindableProperty != null && BindableProperty.PropertyType == typeof(bool))
            {
                bool isAllChecked = true;

                if (DataGridOwner.ItemsSource != null)
                {
                    foreach (var al in DataGridOwner.ItemsSource)
                    {
                        try
                        {
                            if (!(bool)BindableProperty.GetValue(al))
                            {
                                isAllChecked = false;
                            }

                            //Only the first item in the collection is checked. If it's checked, then we assume all other items are checked as well.
                            break;
                        }
                        catch (Exception)
                        {
                            //We continue because some items inside the collection have not been initialized yet.
                            continue;
                        }
                    }
                }

                // Only the Checkbox and Empty behaviours change the header here.
                switch (CheckBoxColumnHeaderBehavior)
                {
                    case CheckBoxColumnHeader_e.Checkbox:
                        // The box is created once. Its handlers are removed before being added, so
                        // repeated calls for each cell keep exactly one subscription each.
                        if (checkbox == null)
                        {
                            checkbox = new SSICheckBox();
                            if (IsWindow11)
                            {
                                checkbox.Windows11Style = true;
                            }
                        }

                        checkbox.IsChecked = isAllChecked;
                        // The theme is copied once, not bound, so it updates only when this method
                        // runs again.
                        checkbox.Theme = (DataGridOwner as SSIDataGrid).Theme;
                        checkbox.Click -= this.Checkbox_Checked;
                        checkbox.PreviewMouseDown -= Checkbox_PreviewMouseDown;
                        checkbox.Click += this.Checkbox_Checked;
                        checkbox.PreviewMouseDown += Checkbox_PreviewMouseDown;

                        // Sorting is turned off so that clicks on the header reach the check box
                        // instead of re-sorting the grid.
                        CanUserSort = false;

                        // The header string set by InitializeColumn is replaced with the check
                        // box.
                        Header = checkbox;

                        // Re-applies the same OS check that set IsWindow11 at construction.
                        if (SSIWindow.IsOSWindows11())
                        {
                            checkbox.Windows11Style = true;
                        }
                        else
                        {
                            checkbox.Windows11Style = false;
                        }

                        break;
                    case CheckBoxColumnHeader_e.Empty:
                        // InitializeColumn resets a null Header to the path string before this
                        // runs, so each generation sets the header to the path and then clears it
                        // again.
                        Header = null;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Marks presses with a click count of two or more as handled. Only single clicks then
        /// reach the header check box.
        /// </summary>
        private void Checkbox_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ClickCount >= 2)
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Runs on a header click and writes the check box state to BindableProperty on every item
        /// in the grid's Items view. Items that reject the value are skipped. Rows update only if
        /// their items report the property change.
        /// </summary>
        private void Checkbox_Checked(object sender, RoutedEventArgs e)
        {
            bool? isAllChanged = (sender as SSICheckBox).IsChecked;
            ItemCollection collection = DataGridOwner.Items;

            //Do nothing when the ItemsSource is null.
            if (collection == null)
            {
                return;
            }

            foreach (var al in collection)
            {
                try
                {
                    BindableProperty.SetValue(al, isAllChanged);
                }
                catch (Exception)
                {
                    //We continue because some items inside the collection have not been initialized yet.
                    continue;
                }
            }
        }

        /// <summary>
        /// Order matters: the checks guard the header default, and setting a default header before
        /// InitializeCellProperties lets AdjustCheckboxHeader replace it afterwards.
        /// </summary>
        protected void InitializeColumn(SSIDataGrid brasatecDataGridOwner, object dataItem)
        {
            //Trow exceptions if certain properties are null.
            CatchExceptions(brasatecDataGridOwner);

            //If the header is not set, we set it as the column binding property.
            Header = Header ?? ((Binding)Binding).Path.Path;

            //Initialize basic properties
            InitializeCellProperties(dataItem);
        }

        /// <summary>
        /// Finds the header's MappingComboBox the first time the header is realized, hooks its
        /// selection handler, and restores the last choice. Restoring raises SelectionChanged,
        /// which writes the same value back to MappingDictionary. Until the header exists, the
        /// method returns and tries again on a later call.
        /// </summary>
        protected void InitializeMappingComboBox(SSIDataGrid brasatecDataGridOwner)
        {
            if (MappingComboBox == null)
            {
                //Get the header of the column.
                DataGridColumnHeader columnHeader = GetDataGridColumnHeader(this, brasatecDataGridOwner);

                //'columnHeader' can be null when the page is initially loaded and all is set to show a column.
                if (columnHeader == null)
                {
                    // A later call retries, because MappingComboBox is still null.
                    return;
                }

                //Find the name of the MappingColumnHeaderTemplate.
                MappingComboBox = columnHeader.Template.FindName("MappingComboBox", columnHeader) as BRASATECComboBox;

                // The handler is removed before it is added, so at most one subscription exists.
                if (MappingComboBox != null)
                {
                    //Remove SelectionChanged event then add it again to avoid duplications.
                    MappingComboBox.SelectionChanged -= OnMappingComboBoxSelectionChanged;
                    MappingComboBox.SelectionChanged += OnMappingComboBoxSelectionChanged;
                }

                if (SelectedMappingItem != null) { MappingComboBox.SelectedItem = SelectedMappingItem; }
            }
        }
        #endregion
    }
}
