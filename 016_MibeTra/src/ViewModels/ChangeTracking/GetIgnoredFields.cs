using Prism.Events;
using TalteRo.ChangeTracking;
using MibeTra.Models;

namespace MibeTra.ViewModels.ChangeTracking
{
    /// <summary>
    /// Prism event for passing ignored fields
    /// </summary>
    public class GetIgnoredFields : PubSubEvent<ChangeTrackingSettings>
    {
    }
}
