/*
 * Hosts the remote-project sync dialog and tracks whether the active project has unsaved sync
 * settings. Child views publish PassIsBusyEvent and PassPromptProjectSave through the event
 * aggregator, and this view model mirrors them into IsBusy and PromptSave. The save command writes
 * the project file and clears PromptSave. It is disabled while IsBusy is true. Closing the dialog
 * removes the SyncRemoteProjects region.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using MSProjectUtilities;

using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using Prism.Services.Dialogs;

using MibeTra.Events;

using TalteRo.MultiProject;

namespace MibeTra.ViewModels.MultiProject
{
	public class SyncRemoteProjectsViewModel : MSProjectViewModelBase, IDialogAware
	{
		private readonly IRegionManager _regionManager;
		private readonly IEventAggregator _ea;

		#region [ Properties ]

		object _selectedView;
		public object SelectedView
		{
			get
			{
				return _selectedView;
			}
			set
			{
				SetProperty(ref _selectedView, value);
			}
		}

		bool _promptSave;
		public bool PromptSave
		{
			get { return _promptSave; }
			set
			{
				SetProperty(ref _promptSave, value);
			}
		}

		#endregion

		#region [ DialogAware interface implementation ]

		public event Action<IDialogResult> RequestClose;

		#endregion

		#region [ DialogAware Methods Implementation ]

		public bool CanCloseDialog()
		{
			return true;
		}

		public void OnDialogClosed()
		{
			// Removing the region on close keeps its name from staying registered with the region
			// manager after the dialog goes away.
			_regionManager.Regions.Remove("SyncRemoteProjects");
		}

		public void OnDialogOpened(IDialogParameters parameters)
		{
			// Reloads the project's custom field data each time the dialog opens.
			_mspHelper.Fields.RefreshCustomFields();
		}

		#endregion

		#region [ Constuctors ]

		public SyncRemoteProjectsViewModel(IRegionManager regionManager, IMSPHelper mspHelper, ISubprojectSynchronizer spSyncer, IEventAggregator ea)
			: base(mspHelper)
		{
			PromptSave = false;
			Title = "Sync Remote Projects";
			_regionManager = regionManager;
			_ea = ea;
			_ea.GetEvent<PassIsBusyEvent>().Subscribe(OnIsBusyPassed);
			_ea.GetEvent<PassPromptProjectSave>().Subscribe(OnPromptProjectSave);
			// ObservesProperty makes the command re-check CanExecuteSaveProjectCommand whenever
			// IsBusy changes, so its enabled state follows the busy flag.
			SaveProjectCommand.ObservesProperty(() => IsBusy);
			//Call to InitializeProperties() to retrieve settings from the current project.
			spSyncer.InitializeProperties(mspHelper.Application.ActiveProject);
		}

		#endregion

		#region [ SaveProjectCommand ]

		private DelegateCommand _saveProjectCommand;
		public DelegateCommand SaveProjectCommand => _saveProjectCommand ?? (_saveProjectCommand = new DelegateCommand(ExecuteSaveProjectCommand, CanExecuteSaveProjectCommand));

		private void ExecuteSaveProjectCommand()
		{
			// Setting IsBusy first disables the command through CanExecuteSaveProjectCommand while
			// the save runs.
			IsBusy = true;
			try
			{
				_mspHelper.Application.FileSave();
				// PromptSave is cleared only when FileSave returns without throwing; on failure it
				// stays true, so the save prompt remains.
				PromptSave = false;
			}
			catch (Exception)
			{
				System.Windows.Forms.MessageBox.Show($"Project file could not be saved. Please try again.", "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
			}
			// Runs after both a successful save and the caught failure, re-enabling the command.
			IsBusy = false;
		}

		private bool CanExecuteSaveProjectCommand()
		{
			return !IsBusy;
		}

		#endregion

		#region [ Event Handlers ]

		private void OnPromptProjectSave(bool obj)
		{
			PromptSave = obj;
		}

		private void OnIsBusyPassed(bool isBusy)
		{
			IsBusy = isBusy;
		}

		#endregion
	}
}
