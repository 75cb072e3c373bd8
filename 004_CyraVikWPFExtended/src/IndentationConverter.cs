/*
 * Converts a hierarchical item into a run of spaces that grows with the item's depth in the tree.
 * Any other value becomes an empty string.
 */
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using System;
using System.Windows.Data;

namespace CyraVik.WPF.Extended
{
    internal class IndentationConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var spaceStr = " ";
            if (value is ISSIHierarchicalItem item)
            {
                ISSIHierarchicalItem parent = item;
                // The loop counts the item itself and then each ancestor, starting from one space.
                // A root item therefore yields two spaces, and its child yields three.
                while (parent != null)
                {
                    spaceStr += " ";
                    parent = parent.Parent;
                }
                return spaceStr;
            }
            return string.Empty;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
