/*
 * Prism event with no payload, published when the active project changes.
 */
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class ActiveProjectChanged : PubSubEvent { }
}
