/*
 * A Prism event with no payload, published and subscribed through the event aggregator.
 */
using Prism.Events;

namespace MibeTra.ViewModels.ScheduleRisk
{
    public class OpenDirectionalPathToolEvent : PubSubEvent
    {
    }
}
