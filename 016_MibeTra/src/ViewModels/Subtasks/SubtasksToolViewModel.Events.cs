/*
 * Attaches the selection-change handler to MS Project's application and the change handler to the
 * active project. It detaches both again, and EventsHookedUp guards against doing either twice.
 */
namespace MibeTra.ViewModels.Subtasks
{
    public partial class SubtasksToolViewModel
    {
        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            _prjEvents = _mspHelper.Application;
            // The project active at hook time is captured. Its Change handler stays on that
            // project until UnhookEvents runs, even if another project becomes active.
            _activePrj = _mspHelper.Application.ActiveProject;
            _prjEvents.WindowSelectionChange += Application_WindowSelectionChange;
            _activePrj.Change += _activePrj_Change;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.WindowSelectionChange -= Application_WindowSelectionChange;
            _activePrj.Change -= _activePrj_Change;
            EventsHookedUp = false;
        }
    }
}
