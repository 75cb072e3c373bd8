using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace MibeTra.Models
{
    /// <summary>
    /// An observable collection that also tells listeners once its own change notification has run.
    /// </summary>
    public class FlexibleObservableCollection<T> : ObservableCollection<T>
    {
        public event Action<NotifyCollectionChangedEventArgs> AfterOnCollectionChanged;

        protected override void OnCollectionChanged(NotifyCollectionChangedEventArgs e)
        {
            base.OnCollectionChanged(e);
            AfterOnCollectionChanged?.Invoke(e);
        }
    }
}
