/*
 * Attaches the host's window activation handler and stores the application in _prjEvents so
 * UnhookEvents detaches from the same object; EventsHookedUp turns repeated calls into no-ops.
 */
namespace MibeTra.ViewModels.BRASATECToolbox
{
    public partial class AddCommonDependencyViewModel
    {
        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            _prjEvents = _mspHelper.Application;
            _prjEvents.WindowActivate += _prjEvents_WindowActivate;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.WindowActivate -= _prjEvents_WindowActivate;
            EventsHookedUp = false;
        }
    }
}
