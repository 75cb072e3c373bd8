/*
 * Attaches and detaches the window activation handler, guarded by EventsHookedUp; _prjEvents is
 * not assigned here, so it must be set before HookupEvents runs.
 */
namespace MibeTra.ViewModels
{
    public partial class BRASATECChangeImporterViewModel
    {
        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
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
