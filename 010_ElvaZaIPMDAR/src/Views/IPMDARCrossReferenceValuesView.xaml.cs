/*
 * Code-behind for a tabbed editor in which the selected tab item is cast to
 * CrossReferenceValuesModel and its Possibilities list is edited through data grids. Two buttons
 * add a typed-in possibility to the selected tab's list or clear that list. Starting a new row
 * records the selected tab's text, and a grid losing focus after that text has changed commits its
 * pending row.
 */
using ElvaZa.IPMDAR.Models;
using Prism.Ioc;
using Prism.Events;
using CyraVik.Common.Forms.Utilities;
using System.Windows;
using System.Windows.Controls;
using ElvaZa.IPMDAR.Enums;
using System.Linq;
using System.Windows.Media;
using System.Collections.Generic;
using System.ComponentModel;

namespace ElvaZa.IPMDAR.Views
{
    /// <summary>
    /// Interaction logic for IPMDARCrossReferenceValuesView.xaml
    /// </summary>
    public partial class IPMDARCrossReferenceValuesView : CyraVik.WPF.Extended.SSIUserControl
    {
        /// <summary>
        /// Text of the selected tab item as last recorded; null until a row is added or a grid
        /// loses focus.
        /// </summary>
        private string _tempTabItemHeader;
        
        private static T FindVisualChild<T>(DependencyObject parent) where T : DependencyObject
        {
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);
                if (child != null && child is T)
                    return (T)child;
                else
                {
                    T childOfChild = FindVisualChild<T>(child);
                    if (childOfChild != null)
                        return childOfChild;
                }
            }
            return null;
        }

        public IPMDARCrossReferenceValuesView()
        {
            InitializeComponent();
            tabCrossReferenceValues.Items.CurrentChanging += Items_CurrentChanging;
        }

        /// <summary>
        /// Asks WPF to re-render the given grid; it does not reload or re-read the grid's items.
        /// </summary>
        public void RefreshDataGrid(CyraVik.WPF.Extended.SSIDataGrid dg)
        {
            dg.InvalidateVisual();
        }

        /// <summary>
        /// CurrentChanging fires before the current tab moves, so CurrentItem here is the tab being
        /// left. Its last possibility, if non-blank, is removed and added back in the same last
        /// place, leaving contents and order unchanged; a blank last entry or a tab that is not a
        /// model is left alone.
        /// </summary>
        private void Items_CurrentChanging(object sender, CurrentChangingEventArgs e)
        {
            CrossReferenceValuesModel valuesModel = ((ICollectionView)sender).CurrentItem as CrossReferenceValuesModel;
            if (valuesModel == null)
                return;
            var lastPossibility = valuesModel.Possibilities.LastOrDefault();
            if(lastPossibility != null)
            {
                if(!string.IsNullOrWhiteSpace(lastPossibility.CrossReferenceValue))
                {
                    valuesModel.Possibilities.Remove(lastPossibility);
                    valuesModel.Possibilities.Add(lastPossibility);
                }
            }
        }

        private void SSIDataGrid_AddingNewItem(object sender, AddingNewItemEventArgs e)
        {
            var item = this.tabCrossReferenceValues.SelectedItem;
            if (item != null)
            {
                this._tempTabItemHeader = item.ToString();
            }
        }

        private void SSIDataGrid_RowEditEnding(object sender, System.Windows.Controls.DataGridRowEditEndingEventArgs e)
        {
        }

        /// <summary>
        /// id is the selected tab's text, or empty when nothing is selected. The row is committed
        /// only when id differs from the recorded text, which is then updated: a row added on tab A
        /// is committed when the grid loses focus with tab B selected, and a later loss of focus on
        /// B commits nothing. Because the field starts null, a first loss of focus before any row
        /// is added also commits.
        /// </summary>
        private void SSIDataGrid_LostFocus(object sender, RoutedEventArgs e)
        {
            var dataGrid = sender as DataGrid;
            var item = this.tabCrossReferenceValues.SelectedItem;
            var id = string.Empty;
            if(item != null)
            {
                id = item.ToString();
            }

            if (dataGrid != null && id != this._tempTabItemHeader)
            {
                this._tempTabItemHeader = id;
                dataGrid.CommitEdit(DataGridEditingUnit.Row, true);
            }
        }
        
        /// <summary>
        /// Cancelling, blank input or no model tab selected adds nothing; otherwise the input,
        /// untrimmed, becomes a new PossibilityInfo at the end of the selected tab's list.
        /// </summary>
        private void ExecuteAddNewPossibilityCommand()
        {
            SSIInputBoxResult inputBoxResult = SSIInputBox.Show("Add new possibility", "Enter the name of the possbility.", string.Empty);
            if (!inputBoxResult.OK)
                return;

            CrossReferenceValuesModel valuesModel = this.tabCrossReferenceValues.SelectedItem as CrossReferenceValuesModel;
            
            if (!string.IsNullOrWhiteSpace(inputBoxResult.UserInput) && valuesModel != null)
            {
                valuesModel.Possibilities.Add(new PossibilityInfo()
                {
                    CrossReferenceValue = inputBoxResult.UserInput
                });
            } 
        }

        /// <summary>
        /// Clears only the selected tab's possibilities, without asking for confirmation.
        /// </summary>
        private void ExecuteClearEntireListCommand()
        {
            CrossReferenceValuesModel valuesModel = this.tabCrossReferenceValues.SelectedItem as CrossReferenceValuesModel;
            if (valuesModel != null)
                valuesModel.Possibilities.Clear();
        }

        private void SSIButton_Click(object sender, RoutedEventArgs e)
        {
            ExecuteAddNewPossibilityCommand();
        }

        private void SSIButton_Click_1(object sender, RoutedEventArgs e)
        {
            ExecuteClearEntireListCommand();
        }

        private void dgPossibilities_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
        }
    }
}
