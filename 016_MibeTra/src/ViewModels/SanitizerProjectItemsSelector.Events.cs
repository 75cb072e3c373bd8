/*
 * Attaches and detaches two handlers: MS Project's WindowActivate and this object's own
 * PropertyChanged. EventsHookedUp makes repeated calls do nothing.
 */
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ViewModels
{
    public partial class SanitizerProjectItemsSelector
    {
        private _EProjectApp2_Event _projEvents;

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            _projEvents = _mspHelper.Application;
            _projEvents.WindowActivate += _projEvents_WindowActivate;
            // The class listens to its own PropertyChanged only while hooked up, and stops when
            // unhooked.
            PropertyChanged += SanitizerProjectItemsSelector_PropertyChanged;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _projEvents.WindowActivate -= _projEvents_WindowActivate;
            PropertyChanged -= SanitizerProjectItemsSelector_PropertyChanged;
            EventsHookedUp = false;
        }
    }
}
