using MSProjectUtilities;
using MSProjectUtilities.Events;
using Prism.Events;
using CyraVik.Common;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using System;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Recording
{
    public partial class BRASATECChangeRecorder2
    {
        private readonly IMSPHelper _mspHelper;

        public BRASATECChangeRecorder2(IMSPHelper mspHelper, IAldeTix ssiApp, ISSILogger logger, IEventAggregator ea, IProgressKeeper pk)
        {
            _mspHelper = mspHelper;
            _logger = logger;
            _ea = ea;
            _pk = pk;
            _trackingUidsCopiedToClipboard = new List<string>();
            AllProjectChanges = new List<RecordedChanges>();
            Settings = new ChangeRecorderSettings(ssiApp, mspHelper.Application.ActiveProject) { ExportDirectory = GetTCSFileOutputDirectory(ssiApp).FullName };
            PropertyChanged += BRASATECChangeRecorder2_PropertyChanged;
            _prjEvents = mspHelper.Application;
            _prjEvents.WindowActivate += _prjEvents_WindowActivate;
            _prjEvents.ProjectBeforeClose += Application_ProjectBeforeClose;
        }

        private void TurnChangeTrackingEventsOn()
        {
            _prjEvents.ProjectBeforeTaskChange += Application_ProjectBeforeTaskChange;
            _prjEvents.ProjectBeforeTaskDelete += Application_ProjectBeforeTaskDelete;
            _prjEvents.ProjectBeforeTaskNew += Application_ProjectBeforeTaskNew;
            _prjEvents.ProjectTaskNew += Application_ProjectTaskNew;
            _prjEvents.ProjectBeforeAssignmentChange += Application_ProjectBeforeAssignmentChange;
            _prjEvents.ProjectBeforeAssignmentDelete += Application_ProjectBeforeAssignmentDelete;
            _prjEvents.ProjectAssignmentNew += Application_ProjectAssignmentNew;
            _prjEvents.ProjectBeforeSaveBaseline += Application_ProjectBeforeSaveBaseline;
            _prjEvents.ProjectBeforeClearBaseline += Application_ProjectBeforeClearBaseline;
            _ea.GetEvent<DepenedencyAddedViaCodeEvent>().Subscribe(OnDependencyAddedViaCode);

            try
            {
                _clipboardMonitor = new ClipboardMonitor();
                _clipboardMonitor.ClipboardUpdated += _clipBoardMonitor_ClipboardUpdated;
                _keyboardPasteMonitor = new KeyboardPasteMonitor();
                _keyboardPasteMonitor.KeyboardPasteDetected += _keyboardPasteMonitor_KeyboardPasteDetected;
                _keyboardPasteMonitor.KeyboardCutDetected += _keyboardPasteMonitor_KeyboardCutDetected;
                _keyboardPasteMonitor.StartWatchingKeyboardPaste();
                _clipboardMonitor.StartMonitoringClipboard();
            }
            catch (Exception ex)
            {
                _logger.Log(ex.Message);
            }
        }

        private void TurnChangeTrackingEventsOff()
        {
            _prjEvents.ProjectBeforeTaskChange -= Application_ProjectBeforeTaskChange;
            _prjEvents.ProjectBeforeTaskDelete -= Application_ProjectBeforeTaskDelete;
            _prjEvents.ProjectBeforeTaskNew -= Application_ProjectBeforeTaskNew;
            _prjEvents.ProjectTaskNew -= Application_ProjectTaskNew;
            _prjEvents.ProjectBeforeAssignmentChange -= Application_ProjectBeforeAssignmentChange;
            _prjEvents.ProjectBeforeAssignmentDelete -= Application_ProjectBeforeAssignmentDelete;
            _prjEvents.ProjectAssignmentNew -= Application_ProjectAssignmentNew;
            _prjEvents.ProjectBeforeSaveBaseline -= Application_ProjectBeforeSaveBaseline;
            _prjEvents.ProjectBeforeClearBaseline -= Application_ProjectBeforeClearBaseline;
            _ea.GetEvent<DepenedencyAddedViaCodeEvent>().Unsubscribe(OnDependencyAddedViaCode);

            _keyboardPasteMonitor?.Dispose();
            _keyboardPasteMonitor = null;
            if (_clipboardMonitor != null)
            {
                _clipboardMonitor.ClipboardUpdated -= _clipBoardMonitor_ClipboardUpdated;
                _clipboardMonitor.Dispose();
                _clipboardMonitor = null;
            }
        }

        public void Dispose()
        {
            if (_isDisposed)
                return;
            if (CurrentlyRecordingChanges)
                StopTrackingChanges();
            _prjEvents.WindowActivate -= _prjEvents_WindowActivate;
            _prjEvents.ProjectBeforeClose -= Application_ProjectBeforeClose;
            Settings?.Dispose();
            _isDisposed = true;
        }
    }
}
