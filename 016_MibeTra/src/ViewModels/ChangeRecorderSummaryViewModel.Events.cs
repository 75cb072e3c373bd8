/*
 * Attaches and detaches the summary view model's listeners on host window activation and on the
 * change recorder's two after-change events; EventsHookedUp makes repeated calls no-ops.
 */
namespace MibeTra.ViewModels
{
    public partial class ChangeRecorderSummaryViewModel
    {
        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            // Stored so UnhookEvents detaches from the same application object.
            _prjEvents = _mspHelper.Application;
            _prjEvents.WindowActivate += _prjEvents_WindowActivate;
            _changeRecorder.AfterChangeRecorded += _changeRecorder_AfterChangeRecorded;
            _changeRecorder.AfterCurrentProjectChangesChanged += _changeRecorder_AfterCurrentProjectChangesChanged;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.WindowActivate -= _prjEvents_WindowActivate;
            _changeRecorder.AfterChangeRecorded -= _changeRecorder_AfterChangeRecorded;
            _changeRecorder.AfterCurrentProjectChangesChanged -= _changeRecorder_AfterCurrentProjectChangesChanged;
            EventsHookedUp = false;
        }
    }
}
