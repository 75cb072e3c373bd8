/*
 * Provides the shared base for path tool dialogs that are bound to a settings object of type T.
 * Opening the dialog hooks the events, binds the settings to the active project and refreshes
 * custom fields. When a window of a different project is activated, the same rebinding happens
 * again, and a subproject refresh follows if one is needed. Closing the dialog unhooks the events
 * and publishes a tool-closed event that depends on the settings type. It also removes the
 * dialog's region so the region can be registered again later. The run command is enabled only
 * while IsBusy is false, and derived classes implement the run itself.
 */
using System;
using System.Windows;
using Prism.Mvvm;
using Prism.Services.Dialogs;
using System.Collections.Generic;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Events;
using CyraVik.Common.Logging;
using TalteRo.DependencyAnalysis.DirectionalPath;
using MibeTra.Events;
using Application = Microsoft.Office.Interop.MSProject.Application;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms.Views;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using Window = Microsoft.Office.Interop.MSProject.Window;
using MSPExtensions = MSProjectUtilities.MSPWindowExtensions;

namespace MibeTra.ViewModels.DependencyAnalysis
{
    public abstract partial class DependencyPathToolViewModelBase<T> : MSProjectViewModelBase, IDialogAware, IHasEvents, IDisposable where T : DependencyPathToolSettings
    {
        #region Command Props
        public DelegateCommand RunPathAnalysisCommand => _runPathAnalsisCommand 
            ?? (_runPathAnalsisCommand = new DelegateCommand(ExecuteRunPathAnalysisCommand, CanExecuteRunPathAnalysisCommand));
        private bool CanExecuteRunPathAnalysisCommand()
        {
            return !IsBusy;
        }

        protected abstract void ExecuteRunPathAnalysisCommand();
        #endregion
        #region Private Methods
        /// <summary>
        /// Switching between windows of the same project does nothing, because the cached
        /// _activePrj still matches the active project.
        /// </summary>
        protected virtual void _prjEvents_WindowActivate(Window activatedWindow)
        {
            var prj = _mspHelper.Application.ActiveProject;
            if (prj == _activePrj)
                return;

            _activePrj = prj;
            // The settings are rebound before the custom fields are refreshed, so both reflect the
            // newly active project.
            _pathSettings.SetProject(prj);
            _mspHelper.Fields.RefreshCustomFields();

            #region Refresh Subprojects
            // The method stops here unless the multi-project helper reports stale subproject info
            // for this project.
            if (!_mspHelper.MultiProject.SubprojectInfoNeedsToBeRefreshed(prj)) return;

            _mspHelper.MultiProject.NotifyUserOfSubprojectRefresh();
            // The progress bar dialog is centred on the active window and opened before the
            // subproject list is rebuilt.
            ViewHelper.ShowDialogWindowCenter(_mspHelper.Application.ActiveWindow.Handle(), "FloatingProgressBar"
                , null, null, false);
            _mspHelper.MultiProject.RefreshSubprojectList(prj);

            #endregion
        }
        #endregion

        #region Events
        public event Action<IDialogResult> RequestClose;
        #endregion

        #region Constructor
        protected DependencyPathToolViewModelBase(IMSPHelper mspHelper, IEventAggregator ea, IRegionManager rm
            , T pathSettings, string regionName, ISSILogger logger) : base(mspHelper)
        {
            _regionName = regionName;
            _logger = logger;
            _pathSettings = pathSettings;
            _ea = ea;
            _rm = rm;

            RunPathAnalysisCommand.ObservesProperty(() => IsBusy);
        }
        #endregion

        #region Properties
        public object SelectedView
        {
            get => _selectedView;
            set => SetProperty(ref _selectedView, value);
        }
        #endregion

        #region IDialogAware implementations
        public virtual void OnDialogClosed()
        {
            UnhookEvents();
            _ea.GetEvent<TurnEventsOn>().Unsubscribe(HookupEvents);
            // The check compares exact types. Settings of type DirectionalPathSettings publish the
            // directional event, and every other type publishes the connecting path event.
            if (_pathSettings.GetType() == typeof(DirectionalPathSettings))
            {
                _ea.GetEvent<DirectionalPathToolClosedEvent>().Publish();
            }
            else
            {
                _ea.GetEvent<ConnectingPathToolClosedEvent>().Publish();
            }
            // The region is removed under the name given to the constructor, so the next time the
            // dialog opens it can register that region name again.
            _rm.Regions.Remove(_regionName);
        }

        public virtual void OnDialogOpened(IDialogParameters parameters)
        {
            HookupEvents();
            _pathSettings.SetProject(_mspHelper.Application.ActiveProject);
            _mspHelper.Fields.RefreshCustomFields();
        }

        public bool CanCloseDialog()
        {
            return true;
        }

        /// <summary>
        /// Disposing asks the dialog host to close by raising RequestClose with a null result.
        /// </summary>
        public virtual void Dispose()
        {
            RequestClose?.Invoke(null);
        }
        #endregion
    }
}
