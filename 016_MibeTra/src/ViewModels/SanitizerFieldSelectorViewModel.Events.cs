/*
 * Attaches and detaches this view model's handlers for two events: MS Project's WindowActivate
 * and, when a Project Server helper exists, EnterpriseFieldsChanged. The EventsHookedUp flag makes
 * a second HookupEvents or UnhookEvents call return at once, so handlers are neither added twice
 * nor removed twice.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.ProjectServer;

namespace MibeTra.ViewModels
{
    public partial class SanitizerFieldSelectorViewModel
    {
        private _EProjectApp2_Event _projEvents;
        private IProjectServerHelper _projServerHelper;

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            // The application object is stored so that UnhookEvents removes the handler from the
            // same source it was added to.
            _projEvents = _mspHelper.Application;
            _projEvents.WindowActivate += _projEvents_WindowActivate;
            _projServerHelper = _mspHelper.ProjectServer;
            // With no Project Server helper, only the window event is attached. UnhookEvents
            // checks the same field before detaching.
            if (_projServerHelper != null)
                _projServerHelper.EnterpriseFieldsChanged += _projServerHelper_EnterpriseFieldsChanged;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _projEvents.WindowActivate -= _projEvents_WindowActivate;
            if (_projServerHelper != null)
                _projServerHelper.EnterpriseFieldsChanged -= _projServerHelper_EnterpriseFieldsChanged;
            EventsHookedUp = false;
        }
    }
}
