/*
 * Holds the event aggregator shared with derived option view models.
 */
using Prism.Events;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class ChangeTrackingOptionsViewModelBase<T>
    {
        protected IEventAggregator _eventAggregator;
    }
}
