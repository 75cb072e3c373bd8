/*
 * Models a simple column-based grid. Each column has a header, a width share and its text records,
 * which are held in a collection that can take many records with a single refresh.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace CyraVik.WPF.Extended.BRASATECPrimitiveDataGridModels
{
    public interface IDataColumnRecord
    {
        string Value { get; set; }
    }

    public interface IDataSourceColumn
    {
        string Header { get; set; }
        double WidthPercentage { get; set; }
        BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord> Records { get; set; }
    }

    /// <summary>
    /// Observable collection that adds a range with one Reset notification instead of one per item.
    /// </summary>
    public class BRASATECPrimitiveDataGridObservableCollection<T> : ObservableCollection<T>
    {
        public void AddRange(IEnumerable<T> items)
        {
            foreach (var item in items)
                Items.Add(item);
            // Adding through Items raises no per-item events, so this one Reset tells bound views
            // to re-read. An empty range still raises it.
            OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }
    }
}
