/*
 * DataGrid column that shows string or numeric properties as a text block and edits them in a
 * placeholder text box. Both generator methods expect the owning grid to be an SSIDataGrid and
 * rely on members prepared by the base column: BindableProperty, ViewModelPropertyBinding,
 * ThemePropertyBinding and Control. Display shows Placeholder in dimmed italics on the new-item
 * row and strikes through items whose IStrikeable.Strike is true. Editing updates the source on
 * every keystroke and runs a non-empty validation rule. Any exception during generation is shown
 * in a message box and the cell gets a null element.
 */
using CyraVik.WPF.Core;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using System.Windows.Data;
using CyraVik.WPF.Extended.BRASATECDataGridModels;

namespace CyraVik.WPF.Extended
{
    public class BRASATECDataGridTextBoxPlaceHolderColumn : BRASATECDataGridCustomColumn
    {
        public static readonly DependencyProperty PlaceholderProperty =
        DependencyProperty.Register("Placeholder", typeof(string), typeof(BRASATECDataGridTextBoxPlaceHolderColumn), new PropertyMetadata(null));

        public string Placeholder
        {
            get { return (string)GetValue(PlaceholderProperty); }
            set { SetValue(PlaceholderProperty, value); }
        }

        /// <summary>
        /// After the base binding runs, blank text (null, empty or whitespace) in a
        /// BRASATECTextBlock is replaced by Placeholder. Any other control type is left as the base
        /// produced it.
        /// </summary>
        protected override void BindSystemTypeToCell<T>(object dataItem, Action<T> formatDataInControl)
        {
            base.BindSystemTypeToCell<T>(dataItem, formatDataInControl);

            // set placeholder if the control is a literal
            var control = Control as BRASATECTextBlock;

            if (control != null && string.IsNullOrWhiteSpace(control.Text))
            {
                control.Text = Placeholder;

                // indicates empty row / not inputted
                control.Opacity = 0.56;
                control.FontStyle = FontStyles.Italic;
            }
        }

        /// <summary>
        /// Builds the editor for one cell. The column is configured first, then the binding is
        /// tuned, then the control is created and bound, so that the binding settings are in place
        /// before SetBinding uses them.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(System.Windows.Controls.DataGridCell cell, object dataItem)
        {
            try
            {
                // transform datagrid to wrapper
                SSIDataGrid datagrid = DataGridOwner as SSIDataGrid;

                // call the base method if the user wants to catch exceptions
                CatchExceptions(datagrid);

                InitializeCellProperties(dataItem);


                // Pushing every keystroke to the source makes StringValidationRule run while
                // typing. An exception thrown by the property setter becomes a validation error.
                ViewModelPropertyBinding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;
                ViewModelPropertyBinding.ValidatesOnExceptions = true;

                if (BindableProperty != null)
                {
                    // Only string or numeric property types get an editor. Any other type throws,
                    // which the catch below turns into a message box and a null element.
                    if (BindableProperty.PropertyType == typeof(string) || datagrid.IsNumericType(BindableProperty.PropertyType))
                    {
                        this.Control = new BRASATECTextBoxPlaceHolder();

                        //Validation
                        ViewModelPropertyBinding.ValidationRules.Add(new StringValidationRule(Control as BRASATECTextBoxPlaceHolder));

                        (Control as BRASATECTextBoxPlaceHolder).KeyDown += BRASATECDataGridTextBoxPlaceHolderColumn_KeyDown;

                        Control.SetBinding(BRASATECTextBoxPlaceHolder.TextProperty, ViewModelPropertyBinding);
                        Control.SetBinding(BRASATECTextBoxPlaceHolder.ThemeProperty, ThemePropertyBinding);

                        (Control as BRASATECTextBoxPlaceHolder).Placeholder = Placeholder;
                        (Control as BRASATECTextBoxPlaceHolder).Padding = EditingPadding;
                        (Control as BRASATECTextBoxPlaceHolder).SelectionStart = (Control as BRASATECTextBoxPlaceHolder).Text.Length;
                        (Control as BRASATECTextBoxPlaceHolder).BorderThickness = (Thickness)Application.Current.TryFindResource("CellTextBoxBorderThickness");
                    }
                    else
                    { 
                        throw new Exception(string.Format("The column does not contain definition for the type {0}", BindableProperty.PropertyType));
                    }
                }

                else
                {
                    //Check if it's a system type then bind to the cell
                    if (TypeHelper.IsSystemType(dataItem.GetType()))
                    {
                        BindSystemTypeToCell<BRASATECTextBoxPlaceHolder>(dataItem, x =>
                        {
                            x.Text = dataItem.ToString();
                            x.Padding = TextBlockPadding;
                        });
                    }
                    else
                    {
                        var bindingpath = string.Empty;

                        // A Binding with no Path gets a generic message. Otherwise the path text
                        // is put into the message.
                        if (Binding is Binding && (Binding as Binding).Path == null)
                        {
                            throw new Exception("Provided binding property does not exist.");
                        }
                        else
                        {
                            bindingpath = (Binding as Binding).Path.Path;
                        }

                        throw new Exception("Provided binding property " + bindingpath + " does not exist.");
                    }
                }

                (Control as BRASATECTextBoxPlaceHolder).VerticalContentAlignment = VerticalAlignment.Center;
                Control.VerticalAlignment = VerticalAlignment.Center;
                Control.Height = datagrid.ControlHeight;

                // focus the textbox once input is processed
                this.Dispatcher.BeginInvoke(DispatcherPriority.Input, new Action(() => Control.Focus()));

                return Control;
            }
            catch (Exception ex)
            {
                // Shows the message and stack trace to the user. Returning null leaves the cell
                // without an editing element.
                MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }

        /// <summary>
        /// Enter on a blank editor cancels the whole grid edit rather than committing an empty
        /// value, which the validation rule would reject anyway.
        /// </summary>
        private void BRASATECDataGridTextBoxPlaceHolderColumn_KeyDown(object sender, KeyEventArgs e)
        {
            if(string.IsNullOrWhiteSpace((sender as BRASATECTextBoxPlaceHolder).Text) && e.Key==Key.Enter)
            {
                DataGridOwner.CancelEdit();
            }
        }


        /// <summary>
        /// Walks up the visual tree from the cell to find the row that contains it.
        /// </summary>
        /// <param name="cell"></param>
        /// <returns></returns>
        public static DataGridRow GetDataGridRowFromCell(DataGridCell cell)
        {
            DependencyObject parent = VisualTreeHelper.GetParent(cell);

            while (parent != null && parent.GetType() != typeof(DataGridRow))
            {
                parent = VisualTreeHelper.GetParent(parent);
            }

            return parent as DataGridRow;
        }

        /// <summary>
        /// Display counterpart of GenerateEditingElement. InitializeColumn does the setup in one
        /// call, and it follows the same rules for types and bindings.
        /// </summary>
        protected override FrameworkElement GenerateElement(System.Windows.Controls.DataGridCell cell, object dataItem)
        {
            try
            {
                // transform datagrid to wrapper
                SSIDataGrid datagrid = DataGridOwner as SSIDataGrid;
                InitializeColumn(datagrid, dataItem);
                if (BindableProperty != null)
                {
                    if (BindableProperty.PropertyType == typeof(string) || datagrid.IsNumericType(BindableProperty.PropertyType))
                    {
                        this.Control = CreateTextBlock(ViewModelPropertyBinding,ThemePropertyBinding);
                        (Control as BRASATECTextBlock).Padding = TextBlockPadding;

                        var strikeableItem = dataItem as IStrikeable;

                        // The strike bindings are attached only when Strike is already true while
                        // the element is generated. After that they follow changes of Strike on
                        // the row item, through the converters below.
                        if(strikeableItem != null && strikeableItem.Strike)
                        {
                            var bindingTextDecoration = new System.Windows.Data.Binding("Strike");
                            bindingTextDecoration.Converter = new BoolToStrikeStyleConverter();

                            var bindingForeground = new System.Windows.Data.Binding("Strike");
                            bindingForeground.Converter = new BoolToStrikeColorStyleConverter();

                            (Control as BRASATECTextBlock).SetBinding(BRASATECTextBlock.TextDecorationsProperty, bindingTextDecoration);
                            (Control as BRASATECTextBlock).SetBinding(BRASATECTextBlock.ForegroundProperty, bindingForeground);
                        }


                        // set placeholder if the control is a literal
                        var control = Control as BRASATECTextBlock;

                        // Compares the row's item with the new-item placeholder object, so only
                        // the grid's "add new" row shows Placeholder. A null result from
                        // GetDataGridRowFromCell throws here, and the catch reports it.
                        if(GetDataGridRowFromCell(cell).Item == CollectionView.NewItemPlaceholder)
                        {
                            control.Text = Placeholder;

                            // indicates empty row / not inputted
                            control.Opacity = 0.56;
                            control.FontStyle = FontStyles.Italic;
                        }
                    }
                    else
                    { 
                        throw new Exception(string.Format("The column does not contain definition for the type {0}", BindableProperty.PropertyType));
                    }
                }

                else
                {
                    //Check if it's a system type then bind to the cell
                    if (TypeHelper.IsSystemType(dataItem.GetType()))
                    {
                        BindSystemTypeToCell<System.Windows.Controls.TextBlock>(dataItem, x =>
                        {
                            x.Text = dataItem.ToString();
                            x.Padding = TextBlockPadding;
                        });
                    }
                    else
                    {
                        var bindingpath = string.Empty;

                        if (Binding is Binding && (Binding as Binding).Path == null)
                        {
                            throw new Exception("Provided binding property does not exist.");
                        }
                        else
                        {
                            bindingpath = (Binding as Binding).Path.Path;
                        }

                        throw new Exception("Provided binding property " + bindingpath + " does not exist.");
                    }
                }

                // Uses SSIDataGrid.ControlHeight, so the owning grid must be an SSIDataGrid.
                Control.Height = datagrid.ControlHeight;
                Control.VerticalAlignment = VerticalAlignment.Center;

                // return textblock
                return Control;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }
    }
}
