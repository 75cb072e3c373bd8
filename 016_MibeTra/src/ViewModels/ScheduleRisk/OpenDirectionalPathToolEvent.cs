using Prism.Events;
using TalteRo.ProjDirectionalPathDefinitions;

namespace MibeTra.ViewModels.ScheduleRisk
{
    /// <summary>
    /// Payload-free Prism event used to request that the directional path tool open.
    /// </summary>
    public class OpenDirectionalPathToolEvent : PubSubEvent
    {
    }
}
