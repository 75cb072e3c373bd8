/*
 * Holds the Prism event aggregator for SubtasksToolViewModel.
 */
using Prism.Events;

namespace MibeTra.ViewModels.Subtasks
{
    public partial class SubtasksToolViewModel
    {
        private IEventAggregator _ea;
    }
}
