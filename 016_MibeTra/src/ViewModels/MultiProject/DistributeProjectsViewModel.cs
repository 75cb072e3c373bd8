/*
 * Dialog view model that splits the active Microsoft Project plan into subprojects by handing task
 * ID ranges to an ISubprojectDistributor. The constructor fills the field pick lists and default
 * search values. The search command scans a text field of every task and turns the matching tasks
 * into name and ID ranges in the distributor's settings. The distribute command checks those
 * ranges, the target folder and the copy options, then runs the distributor between the helper's
 * OptimizeStart and OptimizeEnd calls. IsBusy is the shared flag that turns all four commands off
 * while work runs.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using Microsoft.Office.Interop.MSProject;
using Microsoft.WindowsAPICodePack.Dialogs;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.ProgressIndication;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Tools;
using System.Linq;
using System.Windows.Forms;

namespace MibeTra.ViewModels.MultiProject
{
	public partial class DistributeProjectsViewModel : MSProjectViewModelBase, IDialogAware
	{
		readonly IEventAggregator _ea;
		readonly IProgressKeeper _pk;
		readonly IAldeTix _app;

		/// <summary>
		/// Created at declaration, unlike the number and text field lists, which the constructor
		/// creates before PopulateFields adds to them.
		/// </summary>
		ObservableCollection<StartFinishFields> _startFinishFields = new ObservableCollection<StartFinishFields>();

		bool _isDistributing;
		SubprojectDistributeDto _selectedSpItem;
		StringComparatorValue _selectedStringComparator;
		string _TextValueOfSearch;
		string _targetFolder;

		DelegateCommand _searchProjectTasks;
		DelegateCommand _browseForFolderCommand;
		DelegateCommand _openTargetFolderCommand;
		DelegateCommand _distributeSubprojectsCommand;

		public ISubprojectDistributor SubprojectDistributor
		{
			get => _spDistributor;
			set => SetProperty(ref _spDistributor, value, nameof(SubprojectDistributor));
		}

		public ObservableCollection<StartFinishFields> StartFinishFields
		{
			get => _startFinishFields;
			set => SetProperty(ref _startFinishFields, value, nameof(StartFinishFields));
		}

		public ObservableCollection<IMSPField> NumberFields
		{
			get => _numberFields;
			set => SetProperty(ref _numberFields, value, nameof(NumberFields));
		}

		/// <summary>
		/// Set together with IsBusy, but only around the actual distribution run, not the checks
		/// before it.
		/// </summary>
		public bool IsDistributing
		{
			get => _isDistributing;
			set => SetProperty(ref _isDistributing, value, nameof(IsDistributing));
		}

		public SubprojectDistributeDto SelectedSpItem
		{
			get => _selectedSpItem;
			set => SetProperty(ref _selectedSpItem, value, nameof(SelectedSpItem));
		}

		public StringComparatorValue SelectedStringComparator
		{
			get => _selectedStringComparator;
			set => SetProperty(ref _selectedStringComparator, value, nameof(SelectedStringComparator));
		}

		public ObservableCollection<IMSPField> TextFieldsToSearch
		{
			get => _textFieldsToSearch;
			set => SetProperty(ref _textFieldsToSearch, value, nameof(TextFieldsToSearch));
		}

		public IMSPField SelectedTextField
		{
			get => _selectedTextField;
			set => SetProperty(ref _selectedTextField, value, nameof(SelectedTextField));
		}

		public string TextValueOfSearch
		{
			get => _TextValueOfSearch;
			set => SetProperty(ref _TextValueOfSearch, value, nameof(TextValueOfSearch));
		}

		public string TargetFolder
		{
			get => _targetFolder;
			set => SetProperty(ref _targetFolder, value, nameof(TargetFolder));
		}

		/// <summary>
		/// Order matters: the collections and SubprojectDistributor must exist before
		/// PopulateFields writes into them, and SetDefaultValues must run after it because it picks
		/// Text9 from the filled TextFieldsToSearch list.
		/// </summary>
		public DistributeProjectsViewModel(IMSPHelper mspHelper, IEventAggregator ea, IProgressKeeper pk, IAldeTix app, ISubprojectDistributor spDist) : base(mspHelper)
		{
			_numberFields = new ObservableCollection<IMSPField>();
			_textFieldsToSearch = new ObservableCollection<IMSPField>();
			this.Title = "Distribute Subprojects";
			_ea = ea;
			_pk = pk;
			_app = app;
			SubprojectDistributor = spDist;
			IsBusy = false;

			// Each CanExecute below returns IsBusy == false, so these subscriptions make the
			// buttons re-query and turn off as soon as IsBusy becomes true.
			DistributeSubprojectsCommand.ObservesProperty(() => IsBusy);
			SearchProjectTasksCommand.ObservesProperty(() => IsBusy);
			BrowseForFolderCommand.ObservesProperty(() => IsBusy);
			OpenTargetFolderCommand.ObservesProperty(() => IsBusy);

			PopulateFields();
			SetDefaultValues();
		}

		private void SetDefaultValues()
		{
			SelectedStringComparator = StringComparatorValue.Contains;
			// Leaves SelectedTextField null if Text9 is not among the task text fields; the search
			// command then refuses to run until the user picks one.
			SelectedTextField = TextFieldsToSearch.Select(f => f).FirstOrDefault(f => f.FieldConstant == PjField.pjTaskText9);
			TextValueOfSearch = ".mpp";
			// Desktop is the fallback, kept when the active project has no local file.
			TargetFolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
			SetTargetFolderToMasterPrjFolderIfPossible();
		}

		private void SetTargetFolderToMasterPrjFolderIfPossible()
		{
			var project = _mspHelper.Application.ActiveProject;
		    // A project from PWA gets no path, so no local path is built from its name;
		    // File.Exists also rules out an unsaved project whose name is not a real file.
		    var projectFilePath = project.IsFromPWA() ? null : Path.GetFullPath(project.FullName);

            if (project.IsFromPWA() == false && File.Exists(projectFilePath))
			{
				TargetFolder = Path.GetDirectoryName(projectFilePath);
			}
		}

		private void PopulateFields()
		{
			StartFinishFields.Clear();
			var startFinishFields = Enum.GetValues(typeof(StartFinishFields)).Cast<StartFinishFields>().ToList();
			// Every enum value whose name contains "Baseline" is left out of the pick list.
			StartFinishFields.AddRange(startFinishFields.Where(f => f.ToString().Contains("Baseline") == false));

			List<IMSPField> numberFields = _mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask);
			NumberFields.AddRange(numberFields);
			// Defaults the UID target to the first task number field, or null when there are none,
			// which the distribute checks later reject if CopyUIDs is on.
			SubprojectDistributor.DistributeSettings.CopyUIDSelectedField = NumberFields.FirstOrDefault();

			List<IMSPField> textFields = _mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask);
			TextFieldsToSearch.AddRange(textFields);
		}

		public DelegateCommand SearchProjectTasksCommand => _searchProjectTasks ?? (_searchProjectTasks = new DelegateCommand(ExecuteSearchProjectTasksCommand, CanExecuteSearchProjectTasksCommand));

		private bool CanExecuteSearchProjectTasksCommand()
		{
			return IsBusy == false;
		}

		private void ExecuteSearchProjectTasksCommand()
		{
			// Both a field and non-blank text are needed; otherwise every task would match or the
			// field lookup would fail.
			if (SelectedTextField == null || string.IsNullOrWhiteSpace(TextValueOfSearch))
			{
				System.Windows.Forms.MessageBox.Show("Please select a Text field and enter a value to search for.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			var project = _mspHelper.Application.ActiveProject;
			// The search text and each field value are both lowercased, so matching ignores case.
			var textField = TextValueOfSearch.ToLower();

			List<int> taskIds = new List<int>();
			foreach (Task task in project.Tasks.Cast<Task>())
            {
				// Blank rows in a Microsoft Project task list come back as null tasks and are
				// skipped.
				if (task == null)
					continue;
				var value = task.GetField(SelectedTextField.FieldConstant);
				switch (SelectedStringComparator)
				{
					case StringComparatorValue.Contains:
						if (value != null && value.ToLower().Contains(textField))
							taskIds.Add(task.ID);
						break;
					case StringComparatorValue.EndsWith:
						if (value != null && value.ToLower().EndsWith(textField))
							taskIds.Add(task.ID);
						break;
					case StringComparatorValue.StartsWith:
						if (value != null && value.ToLower().StartsWith(textField))
							taskIds.Add(task.ID);
						break;
					default:
						throw new NotImplementedException();
				}
			}
			// The earlier subproject list is only replaced when at least one task matched.
			if (taskIds.Count == 0)
			{
				System.Windows.Forms.MessageBox.Show("No tasks found matching the search criteria.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}

			// Each matched task starts a subproject that runs up to the task before the next
			// match; the last one runs to project.Tasks.Count. With matches at IDs 3, 10 and 25 in
			// a 40-task plan the ranges are 3–9, 10–24 and 25–40.
			SubprojectDistributor.DistributeSettings.SubprojectsToDistribute.Clear();
			for (int i = 0; i < taskIds.Count; i++)
			{
				var startTaskID = taskIds[i];
				// The name is the matched field value with ".mpp" removed; Replace is
				// case-sensitive, so ".MPP" stays in the name.
				SubprojectDistributeDto dto = new SubprojectDistributeDto
				{
					ProjectName = project.Tasks[startTaskID].GetField(SelectedTextField.FieldConstant).Replace(".mpp", ""),
					StartID = startTaskID.ToString(),
					EndID = i + 1 < taskIds.Count ? (taskIds[i + 1] - 1).ToString() : project.Tasks.Count.ToString()
				};
				SubprojectDistributor.DistributeSettings.SubprojectsToDistribute.Add(dto);
			}
		}

		public DelegateCommand BrowseForFolderCommand => _browseForFolderCommand ?? (_browseForFolderCommand = new DelegateCommand(ExecuteBrowseForFolderCommand, CanExecuteBrowseForFolderCommand));

		private bool CanExecuteBrowseForFolderCommand()
		{
			return IsBusy == false;
		}

		private void ExecuteBrowseForFolderCommand()
		{
			using (CommonOpenFileDialog dialog = new CommonOpenFileDialog())
			{
				dialog.IsFolderPicker = true;
				dialog.Title = "Select the folder to save subprojects";
				// Desktop is the start folder unless the project's own folder is found below.
				dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
				// Path.GetFullPath runs here even for PWA projects, so any exception is swallowed
				// and the dialog simply opens on the Desktop.
				try
				{
					var project = _mspHelper.Application.ActiveProject;
					var projectFilePath = Path.GetFullPath(project.FullName);

					if (project.IsFromPWA() == false && File.Exists(projectFilePath))
					{
						dialog.InitialDirectory = Path.GetDirectoryName(projectFilePath);
					}
				}
				catch (System.Exception) { }
				// With IsFolderPicker set, FileName holds the chosen folder path.
				if (dialog.ShowDialog() == CommonFileDialogResult.Ok && !string.IsNullOrWhiteSpace(dialog.FileName))
				{
					TargetFolder = dialog.FileName;
				}
			}
		}

		public DelegateCommand OpenTargetFolderCommand => _openTargetFolderCommand ?? (_openTargetFolderCommand = new DelegateCommand(ExecuteOpenTargetFolderCommand, CanExecuteOpenTargetFolderCommand));

		private bool CanExecuteOpenTargetFolderCommand()
		{
			return IsBusy == false;
		}

		private void ExecuteOpenTargetFolderCommand()
		{
			// A missing target folder opens the Desktop rather than failing.
			if (Directory.Exists(TargetFolder) == false)
			{
				Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)); //open default folder instead
				return;
			}
			Process.Start(TargetFolder); //open target folder
		}

		public DelegateCommand DistributeSubprojectsCommand => _distributeSubprojectsCommand ?? (_distributeSubprojectsCommand = new DelegateCommand(ExecuteDistributeSubprojectsCommand, CanExecuteDistributeSubprojectsCommand));

		private void ExecuteDistributeSubprojectsCommand()
		{
			// The checks run in this order and the first failure shows a message and returns; the
			// folder is created before the name and ID checks, so it can exist even when those
			// checks stop the run.
			if (SubprojectDistributor.DistributeSettings.SubprojectsToDistribute.Count == 0)
			{
				System.Windows.Forms.MessageBox.Show("No subprojects available for distribution.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			if (TargetFolder.IndexOfAny(Path.GetInvalidPathChars()) != -1 || string.IsNullOrWhiteSpace(TargetFolder))
			{
				System.Windows.Forms.MessageBox.Show("The target folder path is invalid. Please select a valid folder.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			DirectoryInfo dir = new DirectoryInfo(TargetFolder);
			if (dir.Exists == false)
				dir.Create();

			if (AreSubprojectNamesValid() == false)
			{
				System.Windows.Forms.MessageBox.Show("Please enter valid names for all subprojects.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			if (AreEnteredIDsValid() == false)
			{
				System.Windows.Forms.MessageBox.Show("Please enter valid IDs for all subprojects.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// Enum.IsDefined rejects a SelectedStartFinishField value that is not one of the
			// enum's members.
			if (SubprojectDistributor.DistributeSettings.CopyStartFinishDates && !Enum.IsDefined(typeof(StartFinishFields), SubprojectDistributor.DistributeSettings.SelectedStartFinishField))
			{
				System.Windows.Forms.MessageBox.Show("Please select a Start/Finish field to copy dates into.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			if (SubprojectDistributor.DistributeSettings.CopyUIDs && SubprojectDistributor.DistributeSettings.CopyUIDSelectedField == null)
			{
				System.Windows.Forms.MessageBox.Show("Please select a Number field to copy UIDs into.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// Both field constants are derived from the one StartFinishFields choice and are only
			// checked for writability when CopyStartFinishDates is on.
			PjField startFieldCon = MSPFieldHelper.GetStartField(SubprojectDistributor.DistributeSettings.SelectedStartFinishField);
			PjField finishFieldCon = MSPFieldHelper.GetFinishField(SubprojectDistributor.DistributeSettings.SelectedStartFinishField);

			if (SubprojectDistributor.DistributeSettings.CopyUIDs && _mspHelper.Application.ActiveProject.IsFieldWritable(SubprojectDistributor.DistributeSettings.CopyUIDSelectedField.FieldConstant, true) == false)
			{
				System.Windows.Forms.MessageBox.Show("The Number field selected to Copy UIDs into cannot be written into.\nPlease select a different field.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			if (SubprojectDistributor.DistributeSettings.CopyStartFinishDates)
			{
				if (_mspHelper.Application.ActiveProject.IsFieldWritable(startFieldCon, true) == false || _mspHelper.Application.ActiveProject.IsFieldWritable(finishFieldCon, true) == false)
				{
					System.Windows.Forms.MessageBox.Show("The Start/Finish fields selected cannot be written into.\nPlease select different fields.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return;
				}
			}

			// Only an explicit No cancels; Yes continues to the distribution.
			if (System.Windows.Forms.MessageBox.Show($"This tool is about to break this project into subprojects into:\n\n{dir.FullName}\n\nYou should save a copy of this project before continuing.\n\nWould you like to continue?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
				return;

			var project = _mspHelper.Application.ActiveProject;
			IsBusy = true;
			IsDistributing = true;
			// OptimizeEnd in the finally block pairs with this call, so it runs even when
			// DistributeSubprojects throws.
			_mspHelper.Optimizer.OptimizeStart(true);
			try
			{
				SubprojectDistributor.DistributeSubprojects(project, dir);

                System.Windows.Forms.MessageBox.Show("Subproject distribution complete.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Process.Start(dir.FullName);
            }
			catch (System.Exception ex)
			{
				// The message and the stack trace are logged as separate entries before the error
				// box is shown.
				_app.Logger.Log("Error during subproject distribution");
				_app.Logger.Log(ex.Message);
				_app.Logger.Log(ex.StackTrace);
				System.Windows.Forms.MessageBox.Show($"An error occurred while distributing subprojects: {ex.Message}", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				_mspHelper.Optimizer.OptimizeEnd();
				// Clearing IsBusy here turns the commands back on after success or failure.
				IsDistributing = false;
				IsBusy = false;
			}
		}

		/// <summary>
		/// A range passes when both StartID and EndID parse as integers and the Tasks indexer
		/// returns for each; any exception from parsing or lookup makes the whole list invalid.
		/// </summary>
		private bool AreEnteredIDsValid()
		{
			var project = _mspHelper.Application.ActiveProject;
			foreach (var subproject in SubprojectDistributor.DistributeSettings.SubprojectsToDistribute)
			{
				try
				{
					int sintStartID = int.Parse(subproject.StartID);
					Task stask = project.Tasks[sintStartID];
				    int sintEndID = int.Parse(subproject.EndID);
				    Task etask = project.Tasks[sintEndID];
				}
				catch
				{
					return false;
				}
			}
			return true;
		}

		private bool AreSubprojectNamesValid()
		{
			foreach (var subproject in SubprojectDistributor.DistributeSettings.SubprojectsToDistribute)
			{
				// A name fails if it has any character that Path.GetInvalidFileNameChars lists, or
				// if it is empty or whitespace.
				if (subproject.ProjectName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || string.IsNullOrWhiteSpace(subproject.ProjectName))
				{
					return false;
				}
			}
			return true;
		}

		private bool CanExecuteDistributeSubprojectsCommand()
		{
			return IsBusy == false;
		}

		public event Action<IDialogResult> RequestClose;

		public bool CanCloseDialog() => true;

		public void OnDialogClosed()
		{

		}

		public void OnDialogOpened(IDialogParameters parameters)
		{
            // Refreshes the helper's custom field data each time the dialog opens; the field pick
            // lists were already filled in the constructor.
            _mspHelper.Fields.RefreshCustomFields();
        }
	}
}
