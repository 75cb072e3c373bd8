using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using MSProjectUtilities;
using System.ComponentModel;
using System.Windows.Forms;
using MSProjProject = Microsoft.Office.Interop.MSProject.Project;
using MSProjPjField = Microsoft.Office.Interop.MSProject.PjField;
using MSProjPjConstraint = Microsoft.Office.Interop.MSProject.PjConstraint;
using Prism.Regions;
using Prism.Commands;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.FileServices;
using CyraVik.Common.EPPlusExcelUtilities;
using Prism.Events;
using CyraVik.Common.Events;
using MibeTra.Events;
using TalteRo.MultiProject;
using CyraVik.Common;
using MibeTra.Models;

namespace MibeTra.ViewModels.MultiProject
{
	public partial class SyncRemoteProjectsSubprojectListViewModel : MSPExcelExportingViewModel, INavigationAware
	{
		public bool IsProjectServer
		{
			get { return _isProjectServer; }
			set { SetProperty(ref _isProjectServer, value); }
		}
		public ObservableCollection<string> ProjectFilePaths
		{
			get { return _projectFilePaths; }
			set { SetProperty(ref _projectFilePaths, value); }
		}
		public bool IsSyncing
		{
			get { return _isSyncing; }
			set { SetProperty(ref _isSyncing, value); }
		}
		public ISubprojectSynchronizer Syncer
		{
			get { return _syncer; }
			set { SetProperty(ref _syncer, value); }
		}
		public SynchronizationMethod SelectedSyncMethod
		{
			get { return _selectedSyncMethod; }
			set { SetProperty(ref _selectedSyncMethod, value); }
		}

		public SyncRemoteProjectsSubprojectListViewModel(IMSPHelper mspHelper, ISubprojectSynchronizer spSyncer, IAldeTix brasatecApp, ISSIExcelHelper xlHelper, 
			IEventAggregator ea, IRegionManager regionManager, IProjectServerFileBrowser enterpriseProjectFileBrowser)
			: base(mspHelper, xlHelper)
		{
			_projectFilePaths = new ObservableCollection<string>();
			Title = "Subproject List";
			IsBusy = false;
			IsSyncing = false;
			IsExporting = false;
			Syncer = spSyncer;
			IsProjectServer = mspHelper.Application.IsConnectedToProjectServer();
			SelectedSyncMethod = SynchronizationMethod.Handoffs;
			_exportDirectory = new System.IO.DirectoryInfo(System.IO.Path.Combine(brasatecApp.InstallDirectory, "Exports", "Multi-Project", "Sync Logs"));

			// Re-evaluates CanExecute whenever IsBusy changes, so these buttons disable while a
			// sync or browse is running. The PWA browse command has no such observer and its
			// CanExecute always returns true.
			BrowseForNormalProjectsCommand.ObservesProperty(() => IsBusy);
			PostDataCommand.ObservesProperty(() => IsBusy);
			GetDataCommand.ObservesProperty(() => IsBusy);

			_brasatecApp = brasatecApp;
			_ea = ea;
			_regionManager = regionManager;
			_enterpriseProjectFileBrowser = enterpriseProjectFileBrowser;
			PropertyChanged += SyncRemoteProjectsSubprojectListViewModel_PropertyChanged;
		}

		/// <summary>
		/// Forwards every IsBusy change through the event aggregator so subscribers outside this
		/// view model can track the busy state.
		/// </summary>
		private void SyncRemoteProjectsSubprojectListViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == nameof(IsBusy))
			{
				_ea.GetEvent<PassIsBusyEvent>().Publish(IsBusy);
			}
		}
		public DelegateCommand BrowseForNormalProjectsCommand
		{
			get
			{
				return _browseForNormalProjectsCommand ?? (_browseForNormalProjectsCommand = new DelegateCommand(
					() =>
					{
						ExecuteBrowseForNormalProjectsCommand();
					},
					() => { return CanExecuteBrowseForNormalProjectsCommand(); }));
			}
		}
		/// <summary>
		/// Adds paths of the selected project files to the <see cref="ObservableCollection{String}"/> of subproject file paths. If a path is already held in the collection, the 
		/// path will not be added again.
		/// </summary>
		private void ExecuteBrowseForNormalProjectsCommand()
		{
			IsBusy = true;

			var paths = FileHelper.BrowseForSpecificFiles(".mpp", "Browse for Project files...");
			// Appends first and then rebuilds the collection from Distinct, so duplicates are
			// dropped while first-seen order is kept. Replacing the instance raises
			// PropertyChanged for ProjectFilePaths, which lets bindings pick up the new
			// collection.
			ProjectFilePaths.AddRange(paths);
			ProjectFilePaths = new ObservableCollection<string>(ProjectFilePaths.Distinct());

			IsBusy = false;
		}
		private bool CanExecuteBrowseForNormalProjectsCommand()
		{
			return !IsBusy;
		}

		public DelegateCommand BrowseForPWAProjectsCommand
		{
			get
			{
				return _browseForPWAProjectsCommand ?? (_browseForPWAProjectsCommand = new DelegateCommand(
					() =>
					{
						ExecuteBrowseForPWAProjectsCommand();
					},
					() => { return CanExecuteBrowseForPWAProjectsCommand(); }));
			}
		}
		/// <summary>
		/// Prompts users with the enterprise project file browser and replaces the <see cref="ObservableCollection{String}"/> of subproject
		/// file paths with the names of the selected projects.
		/// </summary>
		private void ExecuteBrowseForPWAProjectsCommand()
		{
			IsBusy = true;

			var paths = _enterpriseProjectFileBrowser.BrowseForEnterpriseProjects();
			// Replaces the list outright instead of merging, so any local .mpp paths chosen
			// earlier are discarded.
			ProjectFilePaths = new ObservableCollection<string>(paths);

			IsBusy = false;
		}
		private bool CanExecuteBrowseForPWAProjectsCommand()
		{
			return true;
		}

		public DelegateCommand PostDataCommand
		{
			get
			{
				return _postDataCommand ?? (_postDataCommand = new DelegateCommand(
					() =>
					{
						ExecutePostDataCommand();
					},
					() => { return CanExecutePostDataCommand(); }));
			}
		}
		/// <summary>
		/// Executes the posting of data from the active project to the subprojects specified in the <see cref="ObservableCollection{String}"/> of subproject file paths. 
		/// This method handles sending the handoff dates, summary dates, or syncing tasks on a 1 to 1 basis. <para />
		/// After performing the operation, the user is prompted to download the log if the result indicated that something was performed.
		/// </summary>
		private void ExecutePostDataCommand()
		{
			//Does nothing (and will not post any data) if the user has not selected any subprojects
			if (ProjectFilePaths.Count < 1)
			{
				MessageBox.Show("You must browse for subproject files before being able to post data.", "BRASATEC Tools",
					MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			// Returns before IsBusy is set or events are turned off, so the options prompt never
			// runs while the optimizer or event suppression is active.
			if (CanPostData() == false)
			{
				PromptNavigationForOptionsSelection(false);
				return;
			}

			IsBusy = true;
			IsSyncing = true;

			// Events are turned off and the optimizer started before the sync, and both are undone
			// after the try/catch. A failing sync is caught, so the matching OptimizeEnd and
			// TurnEventsOn still run.
			_ea.GetEvent<TurnEventsOff>().Publish();
			_mspHelper.Optimizer.OptimizeStart(false);

			// Stays null when the sync throws, and also when no branch matches the selected
			// method. Either way the log prompt below is skipped.
			dynamic syncResult = null;
			try
			{
				// The checks are separate ifs, not else-ifs, so at most one runs only because
				// SelectedSyncMethod holds a single value.
				if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
				{
					syncResult = Syncer.PostHandoffDatesToSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
				}
				if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
				{
					syncResult = Syncer.PostSummarizedDatesToSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
				}
				if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
				{
					syncResult = Syncer.PostOneToOneDataToSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
				}
			}
			catch (Exception e)
			{
				System.Windows.Forms.MessageBox.Show("An error occured while trying to post data to remote subprojects. See the error log for details.", "BRASATEC Tools",
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				_brasatecApp.Logger.Log(e.Message);
				_brasatecApp.Logger.Log(e.StackTrace);
			}

			// This cleanup sits outside the catch and runs after it, and it must come before the
			// message box and Excel export below.
			_mspHelper.Optimizer.OptimizeEnd();
			_ea.GetEvent<TurnEventsOn>().Publish();
			IsSyncing = false;
			IsBusy = false;

			if (syncResult != null)
			{
				if (System.Windows.Forms.MessageBox.Show("Data has been posted to remote subprojects. Would you like to download the log?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				{
					// Example: a run at 9 minutes past the hour on 5 March 2024 gives "Subproject
					// Sync Log POST_2024-3-5 9". Month and day are not zero-padded and the hour is
					// omitted.
					var logName = $"Subproject Sync Log POST_{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day} {DateTime.Now.Minute}";

					ExportDataToExcel(BuildExportDictionary(syncResult), logName);
				}
			}
		}
		/// <summary>
		/// Navigates users to the sync method options depending on which sync method has been selected by the user.
		/// </summary>
		/// <param name="get">Do we need to navigate to the sync options because of a get operation?</param>
		private void PromptNavigationForOptionsSelection(bool get)
		{
			var message = "";
			var navTarget = "";

			if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
			{
				if (get)
				{
					message = "In order to get handoff dates, you must check at least one of the getting options in the Getting Options Group.";
				}
				else
				{
					message = "In order to post handoff dates, you must check at least one of the posting options in the Posting Options Group.";
				}

				navTarget = "SyncRemoteProjectsHandoffOptions";
			}
			if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
			{
				message = "In order to summarize dates, you must check at least one of the options in the Summarization Options Tab";
				navTarget = "SyncRemoteProjectsHammockOptions";
			}
			if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
			{
				message = "In order to sync tasks one-to-one, you must check at least one of the options in the One-To-One Options Tab";
				navTarget = "SyncRemoteProjectsOneToOneOptions";
			}

			MessageBox.Show(message, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
			// If no method matches, navTarget is still the empty string when RequestNavigate is
			// called.
			_regionManager.RequestNavigate("SyncRemoteProjects", navTarget);
		}
		private bool CanExecutePostDataCommand()
		{
			return !IsBusy;
		}

		public DelegateCommand GetDataCommand
		{
			get
			{
				return _getDataCommand ?? (_getDataCommand = new DelegateCommand(
					() =>
					{
						ExecuteGetDataCommand();
					},
					() => { return CanExecuteGetDataCommand(); }));
			}
		}
		/// <summary>
		/// Executes the retrieval of data from the subprojects specified in the <see cref="ObservableCollection{String}"/> of subproject file paths to the active project. 
		/// This method handles recording the handoff dates, summary dates, or task data on a 1 to 1 basis. <para />
		/// After performing the operation, the user is prompted to download the log if the result indicated that something was performed.
		/// </summary>
		private void ExecuteGetDataCommand()
		{
			//This method has nothing to do if the user has not selected any subprojects to look at.
			if (ProjectFilePaths.Count < 1)
			{
				MessageBox.Show("You must browse for subproject files before being able to post data.", "BRASATEC Tools",
					MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			IsBusy = true;
			IsSyncing = true;

			_ea.GetEvent<TurnEventsOff>().Publish();
			// Unlike posting, the events and optimizer are turned off before CanGetData runs. The
			// options prompt therefore appears while they are off, and they are restored only
			// after it returns.
			_mspHelper.Optimizer.OptimizeStart(false);

			dynamic syncResult = null;
			if (CanGetData())
			{
				try
				{
					if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
					{
						syncResult = Syncer.GetHandoffDatesFromSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
					}
					if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
					{
						syncResult = Syncer.GetSummarizedDatesFromSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
					}
					if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
					{
						syncResult = Syncer.GetOneToOneDataFromSubprojects(_mspHelper.Application.ActiveProject, ProjectFilePaths.ToList());
					}

					// Recalculates and repaints only after a successful get, because the retrieved
					// data was written into the active project. If the sync throws, these two
					// calls are skipped.
					_mspHelper.Application.CalculateProject();
					_mspHelper.Application.RepaintUpperPane();
				}
				catch (Exception e)
				{
					System.Windows.Forms.MessageBox.Show("An error occured while trying to get data from remote subprojects. See the error log for details.", "BRASATEC Tools",
						MessageBoxButtons.OK, MessageBoxIcon.Error);
					_brasatecApp.Logger.Log(e.Message);
					_brasatecApp.Logger.Log(e.StackTrace);
				}
			}
			else
			{
				PromptNavigationForOptionsSelection(true);
			}

			_mspHelper.Optimizer.OptimizeEnd();
			_ea.GetEvent<TurnEventsOn>().Publish();
			IsSyncing = false;
			IsBusy = false;

			if (syncResult != null)
			{
				if (System.Windows.Forms.MessageBox.Show("Dates have been recorded from remote subprojects. Would you like to download the log?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				{
					// Uses the same name pattern as the post log, with GET in place of POST. Two
					// runs in the same minute of the same day get the same name.
					var logName = $"Subproject Sync Log GET_{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day} {DateTime.Now.Minute}";

					ExportDataToExcel(BuildExportDictionary(syncResult), logName);
				}
			}
		}
		private bool CanExecuteGetDataCommand()
		{
			return !IsBusy;
		}

		public DelegateCommand ClearSubprojectsListCommand
		{
			get
			{
				return _clearSubprojectsListCommand ?? (_clearSubprojectsListCommand = new DelegateCommand(
					() =>
					{
						ExecuteClearSubprojectsListCommand();
					},
					() => { return CanExecuteClearSubprojectsListCommand(); }));
			}
		}
		private void ExecuteClearSubprojectsListCommand()
		{
			// Clears the current instance in place rather than replacing it, so bound views update
			// through CollectionChanged.
			ProjectFilePaths.Clear();
		}
		private bool CanExecuteClearSubprojectsListCommand()
		{
			return !IsBusy;
		}

		/// <summary>
		/// Determines if the user has selected at least one option that allows the tool to be executed with the current settings.
		/// </summary>
		/// <returns>Can we execute the command?</returns>
		private bool CanPostData()
		{
			var canExecute = false;
			var doc = _mspHelper.Application.ActiveProject;

			if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
			{
				if (Syncer.HandoffOptions.PostingOptions.PostDateGiverToReceiver)
				{
					canExecute = true;
				}
				if (Syncer.HandoffOptions.PostingOptions.PostDateGiverToGiver)
				{
					canExecute = true;
				}
				if (Syncer.HandoffOptions.PostingOptions.PostDateReceiverToReceiver)
				{
					canExecute = true;
				}
			}
			if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
			{
				if (Syncer.SummarizationOptions.SummarizeCustomDates)
				{
					canExecute = true;
				}
				if (Syncer.SummarizationOptions.SummarizeActualDates)
				{
					canExecute = true;
				}
				if (Syncer.SummarizationOptions.SummarizeBaselineDates)
				{
					canExecute = true;
				}
			}
			if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
			{
				if (Syncer.OneToOneOptions.SyncDurations)
				{
					canExecute = true;
				}

				if (Syncer.OneToOneOptions.SyncActualStarts)
				{
					canExecute = true;
				}

				if (Syncer.OneToOneOptions.SyncActualFinishes)
				{
					canExecute = true;
				}

				if (Syncer.OneToOneOptions.SyncPhysicalPercentCompletes)
				{
					canExecute = true;
				}

				if (Syncer.OneToOneOptions.SyncConstraints)
				{
					canExecute = true;
				}
			}

			return canExecute;
		}
		/// <summary>
		/// Determines if the settings for the currently selected method would actually allow the user to execute the operation.
		/// </summary>
		/// <returns>Can we get the data?</returns>
		private bool CanGetData()
		{
			var fieldsCanWrite = true;
			var optionChosen = false;

			var activeProject = _mspHelper.Application.ActiveProject;

			if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
			{
				//Giver --> Receiver
				if (Syncer.HandoffOptions.GettingOptions.GetDatesGiversToReceivers)
				{
					optionChosen = true;

					// The &= runs CheckFieldCanWrite for every chosen option even after an earlier
					// field has already failed.
					fieldsCanWrite &= CheckFieldCanWrite(activeProject, Syncer.HandoffOptions.GettingOptions.GiverToReceiverDateField);
				}

				//Giver --> Giver
				if (Syncer.HandoffOptions.GettingOptions.GetDatesGiversToGivers)
				{
					optionChosen = true;

					fieldsCanWrite &= CheckFieldCanWrite(activeProject, Syncer.HandoffOptions.GettingOptions.GiverToGiverDateField);
				}

				//Receiver --> Receiver
				if (Syncer.HandoffOptions.GettingOptions.GetDatesReceiversToReceivers)
				{
					optionChosen = true;

					fieldsCanWrite &= CheckFieldCanWrite(activeProject, Syncer.HandoffOptions.GettingOptions.ReceiverToReceiverDateField);
				}
			}
			if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
			{
				//Summary --> Summary (Custom Dates)
				if (Syncer.SummarizationOptions.SummarizeCustomDates)
				{
					optionChosen = true;

					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetStartField(Syncer.SummarizationOptions.PostSummaryCustomDatesTo));
					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetFinishField(Syncer.SummarizationOptions.PostSummaryCustomDatesTo));
				}

				//Summary --> Summary (Actuals)
				if (Syncer.SummarizationOptions.SummarizeActualDates)
				{
					optionChosen = true;

					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetStartField(Syncer.SummarizationOptions.PostSummaryActualDatesTo));
					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetFinishField(Syncer.SummarizationOptions.PostSummaryActualDatesTo));
				}

				//Summary --> Summary (Baseline)
				if (Syncer.SummarizationOptions.SummarizeBaselineDates)
				{
					optionChosen = true;

					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetStartField(Syncer.SummarizationOptions.PostSummaryBaselineDatesTo));
					fieldsCanWrite &= CheckFieldCanWrite(activeProject, MSPFieldHelper.GetFinishField(Syncer.SummarizationOptions.PostSummaryBaselineDatesTo));
				}
			}

			if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
			{
				if (Syncer.OneToOneOptions.SyncDurations)
				{
					optionChosen = true;
				}
				if (Syncer.OneToOneOptions.SyncActualStarts)
				{
					optionChosen = true;
				}
				if (Syncer.OneToOneOptions.SyncActualFinishes)
				{
					optionChosen = true;
				}
				if (Syncer.OneToOneOptions.SyncConstraints)
				{
					optionChosen = true;
				}
				if (Syncer.OneToOneOptions.SyncPhysicalPercentCompletes)
				{
					optionChosen = true;
				}
			}

			if (optionChosen)
			{
				if (fieldsCanWrite)
				{
					return true;
				}
			}

			return false;
		}
		/// <summary>
		/// Checks to see if a field can be written to, and if it cannot, a message box is shown.
		/// </summary>
		/// <param name="prj">Active project</param>
		/// <param name="fieldConst">Field to check</param>
		/// <returns>
		/// <see langword="true"/> - Field can be written to <para />
		/// <see langword="false"/> - Field cannot be written to
		/// </returns>
		private bool CheckFieldCanWrite(MSProjProject prj, MSProjPjField fieldConst)
		{
			var proceed = true;

			if (fieldConst != MSProjPjField.pjTaskStart && fieldConst != MSProjPjField.pjTaskFinish)
			{
				if (!prj.IsFieldWritable(fieldConst, true))
				{
					proceed = false;
				}
			}

			return proceed;
		}

		/// <summary>
		/// Builds an export dictionary from the given dynamic object according to the synchronization method.
		/// </summary>
		/// <param name="syncResult">Result of the synchronization</param>
		/// <returns>Export Dictionary</returns>
		private Dictionary<string, IEnumerable<object>> BuildExportDictionary(dynamic syncResult)
		{
			// For a method that matches none of the branches, the dictionary is returned empty.
			var dict = new Dictionary<string, IEnumerable<object>>();

			if (SelectedSyncMethod == SynchronizationMethod.Handoffs)
			{
				var result = syncResult as HandoffSyncResult;

				dict.Add("Connections Made", result.ConnectionsMade);
				dict.Add("Handoff Info", result.HandoffInfo);
			}
			if (SelectedSyncMethod == SynchronizationMethod.Hammocks)
			{
				var result = syncResult as HammockSyncResult;

				dict.Add("Hammocks Made", result.HammocksMade);
				dict.Add("Hammock Dates", result.HammockDates);
			}
			if (SelectedSyncMethod == SynchronizationMethod.OneToOne)
			{
				var result = syncResult as OneToOneSyncResult;

				dict.Add("Tasks Synchronized", result.TasksSynchronized);
			}

			return dict;
		}

		/// <summary>
		/// Returning false makes Prism create a new instance on each navigation rather than reusing
		/// this one, so the selected paths do not carry over.
		/// </summary>
		public bool IsNavigationTarget(NavigationContext navigationContext)
		{
			return false;
		}

		public void OnNavigatedFrom(NavigationContext navigationContext)
		{

		}

		public void OnNavigatedTo(NavigationContext navigationContext)
		{

		}
	}
}
