/*
 * Payload-free Prism event type, counterpart of TurnEventsOff, carrying no data.
 */
using Prism;
using Prism.Events;

namespace CyraVik.Common.Events
{
    public class TurnEventsOn : PubSubEvent
    {
    }
}
