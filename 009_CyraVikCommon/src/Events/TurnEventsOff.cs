/*
 * Payload-free Prism event type, published and subscribed through Prism's event aggregator.
 */
using Prism;
using Prism.Events;

namespace CyraVik.Common.Events
{
    public class TurnEventsOff : PubSubEvent
	{
	}
}
