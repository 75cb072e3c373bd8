/*
 * Prism event that delivers a single bool value to its subscribers.
 */
using Prism.Events;

namespace MibeTra.Events
{
    public class PassPromptProjectSave : PubSubEvent<bool>
    {
    }
}
