/*
 * View model of the trace-tools dialog window, which hosts the TraceTools region. It refreshes the
 * project's custom fields on creation and mirrors the busy state that child view models publish on
 * PassIsBusyEvent. While the dialog is open it keeps the settings' events hooked; on close it
 * unhooks them and removes the TraceTools region from the region manager.
 */
using System;
using System.Collections.Generic;

using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using Microsoft.Win32;
using WinForms = System.Windows.Forms;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;


using TalteRo.DependencyAnalysis;
using Prism.Services.Dialogs;
using MibeTra.Events;


namespace MibeTra.ViewModels
{
    public class TraceToolsViewModel : MSProjectViewModelBase, IDialogAware
    {
        IRegionManager regionManager;
        IEventAggregator eventAggregator;
        IDialogService dialogService;
        ITraceToolsSettings settings;

        object _selectedView;

        public object SelectedView
        {
            get { return _selectedView; }
            set { SetProperty(ref _selectedView, value); }
        }


        public TraceToolsViewModel
        (
            IRegionManager regionManager,
            IEventAggregator eventAggregator,
            IDialogService dialogService,
            IMSPHelper mspHelper,
            ITraceToolsSettings settings) : base(mspHelper)
        {
            _mspHelper.Fields.RefreshCustomFields();
            this.regionManager = regionManager;
            this.eventAggregator = eventAggregator;
            this.dialogService = dialogService;
            this.settings = settings;
            Title = "SSI Trace Tools";
            this.eventAggregator.GetEvent<PassIsBusyEvent>().Subscribe(SetIsBusy);
        }

        /// <summary>
        /// Handler for PassIsBusyEvent, so any child view model that publishes its busy flag sets
        /// this window's IsBusy too.
        /// </summary>
        private void SetIsBusy(bool obj)
        {
            IsBusy = obj;
        }
        /// <summary>
        /// The dialog can always be closed, even while an analysis is running.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            regionManager.Regions.Remove("TraceTools");
            settings.UnhookEvents();
        }

        /// <summary>
        /// HookupEvents here and UnhookEvents in OnDialogClosed keep the settings subscribed only
        /// while the dialog is open.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            settings.HookupEvents();
        }

        public event Action<IDialogResult> RequestClose;
    }
}
