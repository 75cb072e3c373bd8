/*
 * Payload-free Prism event that subscribers receive through the event aggregator.
 */
using Prism.Events;

namespace TalteRo.MultiProject
{
    public class GRNamesUpdated : PubSubEvent
    {
    }
}
