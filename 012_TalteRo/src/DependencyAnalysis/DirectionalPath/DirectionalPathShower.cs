using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using PjField = Microsoft.Office.Interop.MSProject.PjField;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
	public class DirectionalPathShower : DependencyPathShowerBase<MultiDirectionalPath, DirectionalPathSettings>
	{
		public DirectionalPathShower()
		{
		}

		/// <summary>
		/// Assigns _settings before validating, so a call that throws still leaves these settings
		/// in place for the helpers.
		/// </summary>
		public override void ShowDependencyPath(MultiDirectionalPath dp, DirectionalPathSettings settings)
		{
			_settings = settings;

			// Needs a path object, a focus point and at least one primary path; any of these
			// missing throws a bare Exception before the view is touched.
			if (dp == null)
			{
				throw new Exception();
			}
			else if (dp.FocusPoint == null)
			{
				throw new Exception();
			}
			else if (dp.BackwardPath.PrimaryPath == null && dp.ForwardPath.PrimaryPath == null)
			{
				throw new Exception();
			}

			Microsoft.Office.Interop.MSProject.Application MSPApp = dp.FocusPoint.PointTask.GetApplication();

			// apply view, if applicable
			if (_settings.ChangeOutputView) { MSPApp.ViewApply(_settings.OutputView); }

			// apply table, if applicable
			if (_settings.ChangeOutputTable) { MSPApp.TableApply(_settings.OutputTable); }

			// Holds every task from both directions; the focus point's first forward entry is
			// dropped below when both directions have tasks.
			var tasksToIncludeInDisplay = dp.GetAllPathTasks();

			// exclude the fp's initial driver, if paths exist in both directions (it will appear twice, otherwise)
			if (dp.BackwardPath.PrimaryPath != null && dp.BackwardPath.PrimaryPath.PathTasks.Count > 0
				&& dp.ForwardPath.PrimaryPath != null && dp.ForwardPath.PrimaryPath.PathTasks.Count > 0)
			{
				// Remove takes out only the first matching entry, and only from this display list,
				// not from the path itself.
				tasksToIncludeInDisplay.Remove(dp.ForwardPath.PrimaryPath.PathTasks[0]);
			}

			// Any grouped layout also needs summaries kept, so the filter shows them whenever
			// grouping or summary display is asked for.
			if (_settings.DisplayOption == TracePathDisplayOption.Summaries
				|| _settings.PathDirection == DirectionalPathDirection.Both
				|| _settings.SeparateParallelPaths
				|| _settings.CalculateNearPaths)
			{
				// show summaries, current task always, at this point
				// settings are altered for both directions earlier
				FilterForPathTasks(tasksToIncludeInDisplay, true);
			}
			else
			{
				// show only path tasks
				FilterForPathTasks(tasksToIncludeInDisplay, false);
			}

			// Old values are cleared project-wide first, so tasks from an earlier trace that are
			// no longer on the path don't keep stale log text.
			ClearLogFields(MSPApp.ActiveProject, new[] { _settings.DrivingSlackLogField, _settings.TraceLogField });

			// The log fields must be written before the group is built, because the group is keyed
			// on the trace log field.
			SetLogFields(tasksToIncludeInDisplay, dp.FocusPoint.PointTask);

			var IDField = MSPApp.FieldConstantToFieldName(PjField.pjTaskID);

			// Grouping is only set up for layouts that need more than one band; other cases keep
			// the current group.
			if (_settings.PathDirection == DirectionalPathDirection.Both
				|| _settings.SeparateParallelPaths
				|| _settings.CalculateNearPaths)
			{
				// create path group and clear old
				BuildGroup(MSPApp.ActiveProject);

				// apply group
				MSPApp.GroupApply("BRASATEC Path Analysis");
			}

			if (_settings.DisplayOption == TracePathDisplayOption.Summaries
				|| _settings.SeparateParallelPaths
				|| _settings.CalculateNearPaths
				|| _settings.PathDirection == DirectionalPathDirection.Both)
			{
				// Outline summaries stay on for grouped layouts so each group keeps its parent
				// rows; a plain Summaries display without grouping turns them off.
				var showOutlineSummaries = _settings.SeparateParallelPaths
					|| _settings.PathDirection == DirectionalPathDirection.Both
					|| _settings.CalculateNearPaths;
				MSPApp.OptionsViewEx(DisplaySummaryTasks: showOutlineSummaries);

				var FinishField = MSPApp.FieldConstantToFieldName(PjField.pjTaskFinish);
				var StartField = MSPApp.FieldConstantToFieldName(PjField.pjTaskStart);
				// sort by finish, start, then ID
				MSPApp.Sort(FinishField, true, StartField, true, IDField, GetIDAscending(tasksToIncludeInDisplay, dp.FocusPoint.PointTask), false, Type.Missing);
			}
			else
			{
				// The simple path view sorts by ID alone and always shows outline summaries.
				MSPApp.Sort(IDField, true, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
				MSPApp.OptionsViewEx(DisplaySummaryTasks: true);
			}

			// find the focus point, scroll to it (just probably stays top of windo, after a grouped view), and select it
			MSPViewUtilities.FindValueInTaskView(MSPApp.ActiveProject, PjField.pjTaskUniqueID, dp.FocusPoint.UniqueID.ToString());
		}

		/// <summary>
		/// Build the "BRASATEC Path Analysis" group.  
		/// Sorting and Grouping should be applied after this function is completed.  
		/// This function will delete all existing groups named "BRASATEC Path Analysis".
		/// </summary>
		/// <param name="prj"></param>
		private void BuildGroup(Microsoft.Office.Interop.MSProject.Project prj)
		{
			// Gets the field name for the trace log field; an invalid field rethrows to the
			// caller.
			string LogAndGroupOnField;
			try
			{
				LogAndGroupOnField = prj.GetApplication().FieldConstantToFieldName(_settings.TraceLogField);
			}
			catch (Exception)
			{
				throw;
			}

			// With no field name there is nothing to group on, so no group is built and the caller
			// still applies whatever group exists.
			if (string.IsNullOrWhiteSpace(LogAndGroupOnField)) { return; }

			// may not need to hide/maintain when outlinesummary = FALSE
			bool GroupMaintainHierarchy = _settings.DisplayOption == TracePathDisplayOption.Summaries;

			// clear "BRASATEC Path Analysis" groups from the file, if they exist yet
			foreach (Microsoft.Office.Interop.MSProject.Group2 GroupClr in prj.TaskGroups2)
			{
				// just in case someone changes this group mantainhierarchy or sorts by it, clear BRASATEC Path Analysis groups
				if (GroupClr.Name.ToLower() == "brasatec path analysis")
				{
					// Deleting while enumerating TaskGroups2 is relied on here; matching ignores
					// case, so any casing of the name is removed.
					GroupClr.Delete();
				}
			}
			try
			{
				// Everything below assumes criterion 1 exists right after Add; a COMException
				// anywhere in this block leaves the group partly set up.
				var PathGroup = prj.TaskGroups2.Add("BRASATEC Path Analysis", LogAndGroupOnField);
				PathGroup.MaintainHierarchy = GroupMaintainHierarchy;
				PathGroup.GroupCriteria[1].FontColor = PjColor.pjColorAutomatic;

				// modify 1st criteria to group properly
				// if summaries are to be grouped separately, then add two group criteria
				if ((_settings.PathDirection == DirectionalPathDirection.Both && (_settings.CalculateNearPaths || _settings.SeparateParallelPaths))
					|| (_settings.CalculateNearPaths && _settings.SeparateParallelPaths))
				{
					// need the first, whether path direction is here or there
					PathGroup.GroupCriteria[1].GroupOn = PjGroupOn.pjGroupOnTextPrefix;

					if (_settings.PathDirection != DirectionalPathDirection.Both && _settings.SeparateParallelPaths)
					{
						// Interval 8 groups on the first 8 characters of the log text, enough
						// prefix to keep the comparison sign.
						if (_settings.DependencyRange == PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue)
						{
							// to show >= sign
							PathGroup.GroupCriteria[1].GroupInterval = 8;
						}
					}

					// Interval 4 is the shorter prefix that keeps the direction sign in
					// both-direction traces.
					if (_settings.PathDirection == DirectionalPathDirection.Both)
					{
						if (_settings.SeparateParallelPaths || _settings.CalculateNearPaths)
						{
							// to show both >, < signs
							PathGroup.GroupCriteria[1].GroupInterval = 4;
						}
					}

					// use GroupCriteriaEx because it has fontsize
					// have to address each group level independently for exact font size, otherwise elements end up all too large

					// only get detail line for each group, so summary will appear above the group and not be blank
					PathGroup.GroupCriteria.AddEx(LogAndGroupOnField, true, "", 8);

					// HAVE to set the 2 next groupcriteria because group on = pjgrouponeachvalue sets it to pjgroponalpha, so just copy
					// pertinent settings from the first group.
					// if not setting the font scale, may need to set pjgroponeachvalue
					PathGroup.GroupCriteria[2].FontSize = PathGroup.GroupCriteria[1].FontSize;
					PathGroup.GroupCriteria[2].FontColor = PjColor.pjColorAutomatic;

					// if summaries are to be separated from pahts 
					if (_settings.PathDirection == DirectionalPathDirection.Both && _settings.CalculateNearPaths && _settings.SeparateParallelPaths)
					{
						// need the first, whether path direction is here or there
						PathGroup.GroupCriteria[2].GroupOn = PjGroupOn.pjGroupOnTextPrefix;

						if (_settings.PathDirection == DirectionalPathDirection.Both)
						{
							// Interval 21 is the prefix length used for the second level when both
							// directions, near paths and parallel paths are all on.
							PathGroup.GroupCriteria[2].GroupInterval = 21;
						}

						// use GroupCriteriaEx because it has fontsize
						// have to address each group level independently for exact font size, otherwise elements end up all to large

						// only get detail line for each group, so summary will appear above the group and not be blank
						PathGroup.GroupCriteria.AddEx(LogAndGroupOnField, true, "", 8);
						// HAVE to set the 2 next groupcriteria because group on = pjgrouponeachvalue sets it to pjgroponalpha, so just copy
						// pertinent settings from the first group.
						// if not setting the font scale, may need to set pjgroponeachvalue
						PathGroup.GroupCriteria[3].FontSize = PathGroup.GroupCriteria[2].FontSize;
						PathGroup.GroupCriteria[3].FontColor = PjColor.pjColorAutomatic;
					}
				}

				// Colours are applied after the criteria exist; criterion 2 and 3 colouring below
				// assumes the same conditions that added them.
				PathGroup.GroupCriteria[1].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#DAA628");
				PathGroup.GroupCriteria[1].FontColor = PjColor.pjBlack;

				// 2nd branch exists for if only summaries are to be separated, from paths and near paths below
				if ((_settings.PathDirection == DirectionalPathDirection.Both
					&& _settings.CalculateNearPaths)
					|| _settings.SeparateParallelPaths)
				{
					// This condition does not match the one that adds criterion 2 above in every
					// case; it relies on the indexer throwing, which the COMException catch
					// absorbs.
					PathGroup.GroupCriteria[2].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#1B2956");
					PathGroup.GroupCriteria[2].FontColor = PjColor.pjWhite;
				}

				if (_settings.PathDirection == DirectionalPathDirection.Both
					&& _settings.CalculateNearPaths
					&& _settings.SeparateParallelPaths)
				{
					PathGroup.GroupCriteria[3].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#DEE0E3");
					PathGroup.GroupCriteria[3].FontColor = PjColor.pjBlack;
				}
			}
			catch (System.Runtime.InteropServices.COMException)
			{
				// COM exceptions seems to occur for empty log field collections
			}
		}

		/// <summary>
		/// Filters the view to the given unique IDs; an empty or null list leaves the current
		/// filter in place.
		/// </summary>
		private void FilterForPathTasks(List<DirectionalPathTask> pathTasks, bool showSummaries)
		{
			if (pathTasks == null || pathTasks.Count == 0) { return; }

			var Uids = new List<string>();
			pathTasks.ForEach(pt => Uids.Add(pt.UniqueID.ToString()));
			// The application is taken from the first path task, so all tasks must belong to the
			// same running instance.
			MSPViewUtilities.FilterTaskViewForUniqueValues(pathTasks[0].PathTask.GetApplication(), PjField.pjTaskUniqueID, Uids, showSummaries);
		}

		/// <summary>
		/// Returns true when a task finishing with the focus point has a lower ID, and the sort
		/// passes it as the ID-ascending flag.
		/// </summary>
		private bool GetIDAscending(List<DirectionalPathTask> pts, Microsoft.Office.Interop.MSProject.Task focusTask)
		{
			bool desc = false;
			DateTime focusTaskFinish = focusTask.ScheduledFinish;

			// earliest path task finish == FP finish
			if (pts.Any(pt => pt.PathTask.Finish == focusTaskFinish))
			{
				// determine maximum id of earliest tasks (less than fpid likely) to assess if IDs should be ascending
				var IDs = pts.Where(pt => pt.PathTask.ScheduledFinish == focusTaskFinish).Select(pt => pt.PathTask.ID);
				var focusTaskID = focusTask.ID;
				desc = IDs.Any(id => id < focusTaskID);
			}

			return desc;
		}

		private void SetLogFields(List<DirectionalPathTask> pathTasks, Microsoft.Office.Interop.MSProject.Task focusPoint)
		{
			// if a trace log field was not specified, return
			if (_settings.TraceLogField == default(PjField)) { return; }

			// Defaults to 480 minutes per day, an 8-hour day; despite the name, the value is in
			// minutes.
			double secondsPerDay = 480;

			if (_settings.DrivingSlackLogField != default(PjField))
			{
				// The focus point's calendar sets the day length for every non-elapsed task, not
				// each task's own calendar.
				secondsPerDay = focusPoint.TaskCalendar().MinutesPerDay();
			}

			foreach (DirectionalPathTask pt in pathTasks)
			{
				pt.PathTask.TrySetField(_settings.TraceLogField, pt.TraceLog);

				if (_settings.DrivingSlackLogField != default(PjField))
				{
					double pds;

					if (pt.PathTask.IsDurationElapsed())
					{
						// Elapsed durations use 1440 minutes per calendar day; for example, 2880
						// minutes of slack gives 2 days.
						pds = pt.PathDrivingSlack / 1440.0;
					}
					else
					{
						// For example, 960 minutes over a 480-minute day gives 2 working days.
						pds = pt.PathDrivingSlack / secondsPerDay;
					}

					pt.PathTask.TrySetField(_settings.DrivingSlackLogField, pds.ToString());
				}
			}
		}
	}
}
