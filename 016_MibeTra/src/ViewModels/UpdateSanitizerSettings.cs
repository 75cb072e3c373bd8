/*
 * Prism event with no payload that signals updated sanitizer settings.
 */
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class UpdateSanitizerSettings : PubSubEvent { }
}
