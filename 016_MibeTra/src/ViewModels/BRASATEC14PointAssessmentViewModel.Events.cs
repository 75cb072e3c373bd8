/*
 * Attaches and detaches the view model's listeners: host window activation and selection changes,
 * property changes on the settings and on their critical path settings, its own property changes,
 * and the aggregated updated-settings message. The EventsHookedUp flag turns a repeated call into
 * a no-op, so no handler is added twice or removed when absent.
 */
using Prism.Events;
using MibeTra.ViewModels.FourteenPoint;

namespace MibeTra.ViewModels
{
    public partial class BRASATEC14PointAssessmentViewModel
    {
        private IEventAggregator eventAggregator;

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            // Keeps the host application in _prjEvents so that UnHookEvents detaches from the same
            // object it attached to.
            _prjEvents = _mspHelper.Application;
            _prjEvents.WindowActivate += AppEvents_WindowActivate;
            _prjEvents.WindowSelectionChange += Application_WindowSelectionChange;
            Settings.PropertyChanged += FourteenPointSettings_PropertyChanged;
            Settings.CriticalPathSettings.PropertyChanged += CriticalPathSettings_PropertyChanged;
            PropertyChanged += BRASATEC14PointAssessmentViewModel_PropertyChanged;
            eventAggregator.GetEvent<PassUpdatedFourteenPointSettings>().Subscribe(OnFourteenPointSettingsPassed);
            EventsHookedUp = true;
        }

        public void UnHookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.WindowActivate -= AppEvents_WindowActivate;
            _prjEvents.WindowSelectionChange -= Application_WindowSelectionChange;
            Settings.PropertyChanged -= FourteenPointSettings_PropertyChanged;
            Settings.CriticalPathSettings.PropertyChanged -= CriticalPathSettings_PropertyChanged;
            PropertyChanged -= BRASATEC14PointAssessmentViewModel_PropertyChanged;
            eventAggregator.GetEvent<PassUpdatedFourteenPointSettings>().Unsubscribe(OnFourteenPointSettingsPassed);
            EventsHookedUp = false;
        }
    }
}
