using MSProjectUtilities;
using Prism.Mvvm;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Settings;
using System;
using System.Collections.Generic;
using System.IO;
using MicrosoftProject = Microsoft.Office.Interop.MSProject;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.ProgressIndication;

namespace TalteRo.MultiProject.Tools
{
	public partial class SubprojectDistributor : BindableBase, ISubprojectDistributor
	{
		private readonly IAldeTix _ssiApp;
		private readonly IProgressKeeper _pk;
		private readonly IMultiProjectHandoffSettings _handoffSettings;

		private DistributeSubprojectSettings _distributeSettings;
		public DistributeSubprojectSettings DistributeSettings
		{
			get { return _distributeSettings; }
			set { SetProperty(ref _distributeSettings, value); }
		}

		public SubprojectDistributor(IAldeTix ssiApp, IMSPApp mspApp, IProgressKeeper pk, IMultiProjectHandoffSettings handoffSettings)
		{
			this._ssiApp = ssiApp;
			this._mspApp = mspApp;
			this._pk = pk;
			this._handoffSettings = handoffSettings;

			DistributeSettings = new DistributeSubprojectSettings();
		}

		/// <summary>
		/// Splits the master project into subprojects, using
		/// CyraVik distribution preferences, and saves the
		/// subproject files to outputDirectory
		/// </summary>
		/// <param name="masterProject"></param>
		/// <param name="outputDirectory"></param>
		public void DistributeSubprojects(MicrosoftProject.Project masterProject, DirectoryInfo outputDirectory)
		{
			MicrosoftProject.Application prjApp = masterProject.GetApplication();

			//e.g. 'MasterImportProject.mpp'
			string masterProjectName = masterProject.FullName;

			//save master project
			prjApp.FileSave();

			//some initializtion		
			_pk.Value = 0;
			// One progress step per subproject in the distribute list; an empty list leaves Max at
			// zero and saves no subproject files.
			_pk.Max = DistributeSettings.SubprojectsToDistribute.Count;

			// Fields, baselines, constraints and deadlines are coded once into the master and
			// saved, so every subproject copy made from it inherits them.
			CodeFieldsBasedOnOptions(masterProject);
			masterProject.SaveAs(masterProjectName);

			//Save a copy of the master project, under a new name as a subproject
			//Then subtract the same tasks from the master project as is in 
			//the subproject copy
			List<string> subprojectFilePaths = new List<string>();
			bool originalDisplayAlerts = prjApp.DisplayAlerts;
			try
			{
			foreach (SubprojectDistributeDto subproject in DistributeSettings.SubprojectsToDistribute)
			{
				_pk.Message = $@"Distributing subproject: {subproject.ProjectName}";

				//Must be in a task view for master project (which will be (re)opened
				//for this subproject)
				if (!prjApp.IsActiveViewANormalTaskView())
				{
					prjApp.ApplyFirstNormalTaskView();
				}

				//Must show all tasks before subtracting the ones not in this subproject
				masterProject.ShowAll(false);

				// StartID and EndID are parsed as task IDs, so a non-numeric value throws before
				// anything is deleted; the range is inclusive of both tasks.
				MicrosoftProject.Task startT = masterProject.Tasks[int.Parse(subproject.StartID)];
				MicrosoftProject.Task endT = masterProject.Tasks[int.Parse(subproject.EndID)];

				// Turning alerts off keeps the delete prompts from halting the loop; the previous
				// setting is restored once the loop ends.
				prjApp.DisplayAlerts = false;
				// The tasks outside the range are deleted from the open master itself, which is
				// then saved under the subproject name; the master file on disk keeps all its
				// tasks because it is reopened below.
				DeleteTasksRecursive(masterProject, prjApp, startT, endT);
				masterProject.ShowAll(false);

				//Save new name (copy of current master project) as subproject
				string subprojectName = FileHelper.GetFileNameWithoutFilePath(subproject.ProjectName);
				subprojectName = FileHelper.GetFileNameWithoutExtension(subprojectName, ".mpp");
				// Any path or .mpp extension in ProjectName is stripped, so "A\Site.mpp" and
				// "Site" both become outputDirectory\Site.mpp; two entries with the same base name
				// overwrite each other.
				subprojectName = Path.Combine(outputDirectory.FullName, $@"{subprojectName}.mpp");

				// An existing file is removed first so the save-as does not stop on an overwrite
				// question.
				if (File.Exists(subprojectName))
				{
					File.Delete(subprojectName);
				}

				prjApp.FileSaveAs(Name: subprojectName);
				subprojectFilePaths.Add(subprojectName);

				//Reopen master project
				prjApp.FileOpenEx(masterProjectName);
				// The reference is refreshed because the previous master object now points at the
				// saved subproject.
				masterProject = prjApp.ActiveProject;

				_pk.IncrementProgressValue(1, "");
			}
			}
			finally
			{
				prjApp.DisplayAlerts = originalDisplayAlerts;
			}

			//'subprojectDirectory' should now have all the subprojects in distribute
			//Recursive deletion causes problem with external tasks, so I have to close and reopen
			//each subproject
			foreach (string subprojectFilePath in subprojectFilePaths)
			{
				// Each subproject is opened and closed again, with a prompt to save, before
				// distribution is considered done.
				prjApp.FileOpenEx(subprojectFilePath);
				prjApp.FileCloseEx(MicrosoftProject.PjSaveType.pjPromptSave);
			}
		}

		/// <summary>
		/// These steps need to be accomplished to actually delete the items in the
		/// subproject, since deleting them by the other method will not actually delete
		/// the entries from the database! That would keep them in the subproject. Also,
		/// it would cause a recursive deletion loop
		/// </summary>
		private static void DeleteTasksRecursive(MicrosoftProject.Project masterProject, MicrosoftProject.Application prjApp, MicrosoftProject.Task startT, MicrosoftProject.Task endT)
		{
			//start position in range to delete
			int startLoc = startT.ID;

			//end position in range to delete
			int endLoc = endT.ID;

			string deleteTheseItemsValue = string.Empty;

			// IDs 1 to startLoc-1 and endLoc+1 to the task count are joined with tabs; for start
			// 5, end 7 and 9 tasks the filter text is "1\t2\t3\t4\t8\t9".
			for (int tempIterator = 1; tempIterator < startLoc; tempIterator++)
			{
				//Items after the first one are separated by a tab
				if (string.IsNullOrWhiteSpace(deleteTheseItemsValue))
				{
					deleteTheseItemsValue += string.Format("{0}", tempIterator);
				}
				else
				{
					deleteTheseItemsValue += string.Format("{0}{1}", '\t', tempIterator);
				}
			}
			for (int tempIterator = endLoc + 1; tempIterator <= masterProject.Tasks.Count; tempIterator++)
			{
				//Items after the first one are separated by a tab
				if (string.IsNullOrWhiteSpace(deleteTheseItemsValue))
				{
					deleteTheseItemsValue += string.Format("{0}", tempIterator);
				}
				else
				{
					deleteTheseItemsValue += string.Format("{0}{1}", '\t', tempIterator);
				}
			}

			masterProject.ShowAll(false);

			//If there were things that needed to be deleted execute a loop
			if (!string.IsNullOrWhiteSpace(deleteTheseItemsValue))
			{
				//This filters out the taskID fields
				prjApp.SetAutoFilter(
					prjApp.FieldConstantToFieldName(MicrosoftProject.PjField.pjTaskID),
					MicrosoftProject.PjAutoFilterType.pjAutoFilterIn,
					Criteria1: deleteTheseItemsValue);

				//This shows all the summary tasks, since they are hidden by default
				prjApp.SummaryTasksShow(false);

				//Selects them all so that they can be deleted. Otherwise it
				//only deletes whatever cell is selected. Even though some filters
				//have been added, it selects more than just filtered cells
				prjApp.SelectAll();

				//Deletes all selected cells from the subproject		
				prjApp.EditDelete();

				// It calls itself until the computed list is empty, which happens only once the
				// task count equals endLoc and startLoc is 1; the IDs are re-read from startT and
				// endT, which shift as rows above them go.
				DeleteTasksRecursive(masterProject, prjApp, startT, endT);
			}
		}

		private void CodeFieldsBasedOnOptions(MicrosoftProject.Project masterProject)
		{
			if (DistributeSettings.CopyStartFinishDates)
			{
				masterProject.BaselineSaveAll(
						MicrosoftProject.PjSaveBaselineFrom.pjCopyCurrent,
						MSPFieldHelper.GetSaveBaselineTo(DistributeSettings.SelectedStartFinishField));
			}

			// Handoff flag fields are only initialized when an option that reads them or stamps
			// IDs is on.
			if ((DistributeSettings.CopyUIDs) || (DistributeSettings.AddSFNETToInputs) || (DistributeSettings.AddDeadlineToOutputs))
			{
				_handoffSettings.InitializeProperties(masterProject);

				foreach (MicrosoftProject.Task task in masterProject.Tasks)
				{
					if (task != null)
					{
						//You shouldn't be coding fields unless the task is native
						if (!(bool)task.ExternalTask)
						{
							if (DistributeSettings.CopyUIDs)
							{
								task.SetField(
									DistributeSettings.CopyUIDSelectedField.FieldConstant,
									task.UniqueID.ToString());
							}

							if ((DistributeSettings.AddSFNETToInputs) && (MSPFieldHelper.ParseFlagFieldValue(task.GetField(_handoffSettings.ReceiverFlagField))))
							{
								// The scheduled start is captured before the constraint type
								// changes, so the constraint pins the task to the date it already
								// had.
								DateTime startTime = task.ScheduledStart;
								task.ConstraintType = MicrosoftProject.PjConstraint.pjSNET;
								task.ConstraintDate = startTime;
							}

							if ((DistributeSettings.AddDeadlineToOutputs) && (MSPFieldHelper.ParseFlagFieldValue(task.GetField(_handoffSettings.GiverFlagField))))
							{
								task.Deadline = task.Finish;
							}
						}//external subproject task
					}
				}//foreach task
			}//distribute handoff types
		}

	}
}
