using System.Collections.ObjectModel;
using IMSPField = MSProjectUtilities.Fields.IMSPField;

namespace TalteRo.DependencyAnalysis
{
    public partial class TraceToolsSettings
    {
        private readonly MSProjectUtilities.IMSPFieldHelper _fieldHelper;
        private ObservableCollection<IMSPField> _drivingSlackLogFields;
        private ObservableCollection<IMSPField> _traceLogFields;
        private IMSPField _drivingSlackLogField;
        private IMSPField _traceLogField;

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            PropertyChanged += TraceToolsSettings_PropertyChanged;
            SecondaryPathSettings.PropertyChanged += SecondaryPathSettings_PropertyChanged;
            TertiaryPathSettings.PropertyChanged += TertiaryPathSettings_PropertyChanged;
            _projEvents = _prjApp;
            _projEvents.WindowActivate += ProjEvents_WindowActivate;
            if (_projServerHelper != null)
                _projServerHelper.EnterpriseFieldsChanged += _projServerHelper_EnterpriseFieldsChanged;
            EventsHookedUp = true;
        }

        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            PropertyChanged -= TraceToolsSettings_PropertyChanged;
            SecondaryPathSettings.PropertyChanged -= SecondaryPathSettings_PropertyChanged;
            TertiaryPathSettings.PropertyChanged -= TertiaryPathSettings_PropertyChanged;
            _projEvents.WindowActivate -= ProjEvents_WindowActivate;
            if (_projServerHelper != null)
                _projServerHelper.EnterpriseFieldsChanged -= _projServerHelper_EnterpriseFieldsChanged;
            EventsHookedUp = false;
        }
    }
}
