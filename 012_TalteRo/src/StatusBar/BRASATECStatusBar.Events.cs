/*
 * Attaches and detaches the WindowSelectionChange handler on _prjApp. EventsHookedUp guards both
 * calls, so repeated calls neither add the handler twice nor remove it when it is not attached.
 */
namespace TalteRo.StatusBar
{
    public partial class BRASATECStatusBar
    {
        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            _prjApp.WindowSelectionChange += _prjApp_WindowSelectionChange;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp || _prjApp == null)
                return;
            _prjApp.WindowSelectionChange -= _prjApp_WindowSelectionChange;
            EventsHookedUp = false;
        }
    }
}
