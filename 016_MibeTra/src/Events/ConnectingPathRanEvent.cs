/*
 * Prism event whose subscribers receive a ConnectingPath payload when published.
 */
using Prism.Events;
using TalteRo.DependencyAnalysis.ConnectingPath;

namespace MibeTra.Events
{
    public class ConnectingPathRanEvent : PubSubEvent<ConnectingPath>
    {
    }

}
