/*
 * Prism event published and subscribed to with no payload at all.
 */
using Prism.Events;

namespace MibeTra.Events
{
    internal class DirectionalPathToolClosedEvent : PubSubEvent
    {
    }
}
