using MSProjectUtilities;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.ProgressIndication;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Settings;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using MicrosoftProject = Microsoft.Office.Interop.MSProject;

namespace TalteRo.MultiProject.Tools
{
	public partial class SubprojectIntegrator : BindableBase, ISubprojectIntegrator
	{
		private readonly IAldeTix _ssiApp;
		private readonly IProgressKeeper _pk;

		private IntegrateSubprojectsSettings _integrateSettings;
		public IntegrateSubprojectsSettings IntegrateSettings
		{
			get { return _integrateSettings; }
			set { SetProperty(ref _integrateSettings, value); }
		}

		public SubprojectIntegrator(IAldeTix ssiApp, IMSPApp mspApp, IProgressKeeper pk)
		{
			this._ssiApp = ssiApp;
			this._mspApp = mspApp;
			this._pk = pk;

			IntegrateSettings = new IntegrateSubprojectsSettings();
		}

		/// <summary>
		/// Integrates all the project files at the provided file path into the currently active project
		/// </summary>
		/// <param name="subprojectPaths">A List of the paths (e.g. "C:\Projects\microProject.mpp") to insert into the current master project</param>
		/// <returns>A result object containing the list of subprojects that were successfully integrated
		///		and a list of subprojects that failed to integrate</returns>
		public IntegrationResult IntegrateSubprojects(IEnumerable<string> subprojectPaths)
		{
			IntegrationResult result = new IntegrationResult();

			//some initializtion		
			_pk.Value = 0;
			// Count() enumerates the sequence; it is enumerated again for the start date pass and
			// the insert loop, so a one-shot sequence would give nothing later.
			_pk.Max = subprojectPaths.Count();

			MicrosoftProject.Project masterProject = _mspApp.Application.ActiveProject;

			//Make all subprojects' start dates be no earlier than master project Start
			if (IntegrateSettings.SetMasterProjectStartDate)
			{
				// This runs before insertion because it reads each subproject from its file, and
				// it opens every file and makes each one active.
				SetMasterProjectStartDateToEarliest(masterProject, subprojectPaths);
			}

			//Make sure to set the master project as active (in case it currently isn't)
			masterProject.SetAsActiveProject();

			foreach (string subprojectPath in subprojectPaths)
			{
				_pk.Message = $@"Inserting: {FileHelper.GetFileNameWithoutFilePath(subprojectPath)}";

				// Each file is inserted separately so a failure is recorded for that path alone
				// rather than failing the whole batch.
				bool success =
					_mspApp.Application.ConsolidateProjects(
						subprojectPath,
						false,
						IntegrateSettings.LinkToSourceFile,
						System.Type.Missing,
						true,
						MicrosoftProject.PjPoolOpen.pjDoNotOpenPool);

				_pk.IncrementProgressValue(1, "");

				if (success)
				{
					result.IntegratedSubprojects.Add(subprojectPath);
				}
				else
				{
					result.FailedSubprojects.Add(subprojectPath);
				}
			}//foreach subporject

			//As of right now, copying subproject dates copies the dates for the whole master project
			if (IntegrateSettings.CopySubprojectDates)
			{
				// The baseline is saved for the whole master, not just the inserted subprojects.
				_mspApp.Application.BaselineSave(
					true,
					MicrosoftProject.PjSaveBaselineFrom.pjCopyCurrent,
					MSPFieldHelper.GetSaveBaselineTo(IntegrateSettings.SelectedStartFinishField));
			}

			return result;
		}

		/// <summary>
		/// This method makes the master project start date the earliest of its own start date
		/// and the subproject project start dates. Subprojects that start later than that date
		/// get start-no-earlier-than constraints on the tasks starting on their project start date.
		/// 
		/// This method can be called even before integration has taken place, since it gets
		/// all the project start dates of the subprojects based on their file paths.
		/// </summary>
		/// <param name="masterProject">The master project to set the start date in</param>
		/// <param name="subprojectPaths">Used for retrieving the project start date of each subproject</param>
		private void SetMasterProjectStartDateToEarliest(MicrosoftProject.Project masterProject, IEnumerable<string> subprojectPaths)
		{
			//Get the start date of the master project as the starting point
			System.DateTime earliestProjectStartDate = masterProject.ProjectStart;

			//Keep a list to be able to constrain subprojects that start later
			//than the master project start date
			List<MicrosoftProject.Project> subprojects = new List<MicrosoftProject.Project>();

			//Show all and unfilter would be required if there are problems with getting the subproject start date
			//But, in my opinion, the subproject project start date should never be earlier than all its tasks,
			//so I don't think that is necessary
			foreach (string subprojectPath in subprojectPaths)
			{
				// Opening a file makes it the active project, and that is how the subproject
				// reference is obtained below.
				this._mspApp.Application.FileOpenEx(subprojectPath);

				MicrosoftProject.Project subproject = _mspApp.Application.ActiveProject;

				if (subproject != null)
				{
					subprojects.Add(subproject);
				}

				//Set the earliest date to the subproject's date, if the subproject has an earlier date
				if (subproject.ProjectStart < earliestProjectStartDate)
				{
					earliestProjectStartDate = subproject.ProjectStart;
				}
			}//foreach subproject

			//Set the master project start to be the same as the earliest start date among the subprojects
			masterProject.ProjectStart = earliestProjectStartDate.Date;

			//Constrain the subprojects that start later than the master project start
			foreach (MicrosoftProject.Project subproject in subprojects)
			{
				// Subprojects whose start falls on the earliest date, at any time of day, get no
				// constraints.
				if (!(subproject.ProjectStart <= earliestProjectStartDate.Date))
				{
					System.DateTime actualSubprojectProjectStart = subproject.ProjectStart;

					subproject.SetAsActiveProject();
					subproject.ShowAll(false);
					subproject.Application.SummaryTasksShow(false);

					//Filter out only the tasks that start on the subproject's project start date
					string startField = subproject.Application.FieldConstantToFieldName(MicrosoftProject.PjField.pjTaskStart);
					// Tasks starting anywhere within the subproject's start day are kept: at or
					// after midnight and before midnight of the next day.
					string filterDate1 = actualSubprojectProjectStart.Date.ToString();
					string filterDate2 = (actualSubprojectProjectStart.Date.AddDays(1)).ToString();
					subproject.Application.SetAutoFilter(
						startField,
						MicrosoftProject.PjAutoFilterType.pjAutoFilterCustom,
						"is greater than or equal to", filterDate1,
						"and",
						"is less than", filterDate2);

					//Filter out N/A actual starts, since you can't constrain them
					string actualStartField = subproject.Application.FieldConstantToFieldName(MicrosoftProject.PjField.pjTaskActualStart);
					// Tasks that have already started have an actual start and cannot take a start
					// constraint, so only rows with "NA" are kept.
					subproject.Application.SetAutoFilter(
						actualStartField,
						MicrosoftProject.PjAutoFilterType.pjAutoFilterCustom,
						"equals", "NA");

					//Select all cells in the subproject
					subproject.Application.SelectAll();

					//Set each task's SNET, adding that constraint to the top of the project
					foreach (MicrosoftProject.Task subprojectTask in subproject.Application.SelectedTasks())
					{
						subprojectTask.ConstraintType = MicrosoftProject.PjConstraint.pjSNET;
						// The constraint uses the full start date and time, not the day part the
						// filter used.
						subprojectTask.ConstraintDate = actualSubprojectProjectStart;
					}
				}//if subproject project start is later than master project start
			}//foreach subproject
		}//SetMasterProjectStartDateToEarliest

		private void CopySubprojectCalendarsToMaster(MicrosoftProject.Project masterProject, IEnumerable<string> subprojectPaths)
		{
			List<MicrosoftProject.Project> subprojects = new List<MicrosoftProject.Project>();

			// Names are taken from the master before any copying, so a calendar copied from one
			// subproject does not prompt when a later subproject brings one with the same name.
			HashSet<string> masterCalendarNames =
				new HashSet<string>(masterProject.BaseCalendars.Cast<MicrosoftProject.Calendar>().Select(c => c.Name));

			foreach (string subprojectPath in subprojectPaths)
			{
				//Keep list of the subproject calendar names, because the subprojects will be open
				HashSet<string> subprojectCalendarNames = new HashSet<string>();

				this._mspApp.Application.FileOpenEx(subprojectPath);

				MicrosoftProject.Project subproject = _mspApp.Application.ActiveProject;

				if (subproject != null)
				{
					subprojects.Add(subproject);
				}

				//You always have to at least bring the subproject cal to master project
				subprojectCalendarNames.Add(subproject.Calendar.Name);

				subproject.ShowAll(false);
				subproject.Application.SummaryTasksShow(false);

				string taskCalendarField = subproject.Application.FieldConstantToFieldName(MicrosoftProject.PjField.pjTaskCalendar);

				//Filter out any tasks whose calendar is None (default, usually used for rollups)
				subproject.Application.SetAutoFilter(
					taskCalendarField,
					MicrosoftProject.PjAutoFilterType.pjAutoFilterCustom,
					"does not equal", "None");

				//Select all tasks in the filtered table
				subproject.Application.SelectAll();
				foreach (MicrosoftProject.Task task in subproject.Application.SelectedTasks())
				{
					string taskCalendarName = task.Calendar;
					if (taskCalendarName != null)
					{
						subprojectCalendarNames.Add(taskCalendarName);
					}
				}

				//Copy all calendars from subproject to master project if they don't already exist
				//in master, or if they exist but user wants to overwrite them
				foreach (string subprojectCalendarName in subprojectCalendarNames)
				{
					// A new name is copied without asking; an existing name is overwritten unless
					// the user answers No.
					if (!masterCalendarNames.Contains(subprojectCalendarName) ||
						MessageBox.Show($"Calendar '{subprojectCalendarName}' already exists in master project. Do you want to overwrite it?", "Calendar already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.No)
					{
						subproject.Application.OrganizerMoveItem(
							MicrosoftProject.PjOrganizer.pjCalendars,
							subproject.Name,
							masterProject.Name,
							subprojectCalendarName,
							true);
					}
				}
			}//foreach subporject
		}//CopySubprojectCalendarsToMaster

		public bool IntegrateSubprojects2(IEnumerable<string> subprojectFilePaths)
		{
			// All paths are joined with the current culture's list separator and passed as one
			// call, so one bool covers the whole set and does not say which file failed.
			string subprojectNames = string.Join(CultureInfo.CurrentCulture.TextInfo.ListSeparator, subprojectFilePaths);

			return
				_mspApp.Application.ConsolidateProjects(
						subprojectNames,
						false,
						IntegrateSettings.LinkToSourceFile,
						System.Type.Missing,
						true,
						MicrosoftProject.PjPoolOpen.pjDoNotOpenPool);
		}

	}
}
