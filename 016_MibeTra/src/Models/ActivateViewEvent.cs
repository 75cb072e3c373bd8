/*
 * Prism event whose payload is the project view model to activate.
 */
using Prism.Events;
using MibeTra.ViewModels;

namespace MibeTra.Models
{
    public class ActivateViewEvent : PubSubEvent<MSProjectViewModelBase>
    {
    }
}
