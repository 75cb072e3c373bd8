/*
 * Holds the item array passed to the constructor and exposes it as a read-only ItemsSource that is
 * fixed once the object is built.
 */
using System.Collections.Generic;

namespace CyraVik.WPF.Extended
{
    public class FilterColumn
    {
        private Dictionary<object, bool> CheckedStates = new Dictionary<object, bool>();
        private Dictionary<object, bool> VisibleStates = new Dictionary<object, bool>();

        public FilterColumn(object[] itemsSource)
        {
            ItemsSource = itemsSource;
        }

        public object[] ItemsSource { get; }
    }
}
