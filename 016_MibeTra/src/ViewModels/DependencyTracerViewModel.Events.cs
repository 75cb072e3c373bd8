/*
 * Attaches and detaches the dependency tracer's listeners on host selection changes, the active
 * project's changes and the tracer settings' project-changed and settings-saved events; the
 * private _eventsHookedUp field guards both methods.
 */
namespace MibeTra.ViewModels
{
    public partial class DependencyTracerViewModel
    {
        public void HookupEvents()
        {
            if (_eventsHookedUp)
                return;
            _prjEvents = _mspHelper.Application;
            // Captured at hook time, so UnhookEvents removes Change from this same project.
            _activePrj = _mspHelper.Application.ActiveProject;
            _prjEvents.WindowSelectionChange += _prjApp_WindowSelectionChange;
            _activePrj.Change += ActiveProject_Change;
            DTSettings.AfterProjectChanged += DTSettings_AfterProjectChanged;
            DTSettings.AfterSettingsSaved += DTSettings_AfterSettingsSaved;
            _eventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!_eventsHookedUp)
                return;
            _prjEvents.WindowSelectionChange -= _prjApp_WindowSelectionChange;
            _activePrj.Change -= ActiveProject_Change;
            DTSettings.AfterProjectChanged -= DTSettings_AfterProjectChanged;
            DTSettings.AfterSettingsSaved -= DTSettings_AfterSettingsSaved;
            _eventsHookedUp = false;
        }
    }
}
