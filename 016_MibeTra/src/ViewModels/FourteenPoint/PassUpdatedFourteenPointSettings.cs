/*
 * Prism event that passes updated fourteen-point settings to subscribers.
 */
using Prism.Events;
using TalteRo.ScheduleHealth.DCMA;

namespace MibeTra.ViewModels.FourteenPoint
{
    public class PassUpdatedFourteenPointSettings : PubSubEvent<IFourteenPointSettings>
    {
    }
}
