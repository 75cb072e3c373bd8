/*
 * Prism event with no payload, published after a sanitization run.
 */
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class AfterSanitization : PubSubEvent { }
}
