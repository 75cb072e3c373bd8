/*
 * Builds a SchedulePerformanceDataset from an MS Project project. It visits project-level data,
 * base calendars, resources and active tasks in that order, and adds each section only when its
 * settings flag is on. The injected object generator builds the individual records, while this
 * class chooses which items are visited, filters constraints and relationships, and wraps failures
 * in typed SPD exceptions naming the failing item. The progress maximum is set up front, and items
 * advance it as they are visited. _addedCalendarGuids is cleared per run and shared by the
 * calendar and task steps so that task calendars are not added twice.
 */
using CyraVik.Common.ProgressIndication;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.Extensions;
using ElvaZa.IPMDAR.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using ElvaZa.IPMDAR.Settings;
using System.Reflection;
using CyraVik.Common.TextServices;

namespace ElvaZa.IPMDAR
{
	public partial class SPDGenerator : ISPDGenerator
	{
		private readonly I_IPMDAR_ObjectGenerator _objGenerator;
		private readonly IProgressKeeper _pk;
		private readonly IMSPIntegratedProjectHelper _mph;
		private readonly I_IPMDAR_Settings _settings;
		/// <summary>
		/// Guids of calendars already passed to AddCalendarDataToSPD in the current run; it is
		/// filled there and read by CheckTaskCalendar.
		/// </summary>
		private readonly HashSet<string> _addedCalendarGuids = new HashSet<string>();

		public SPDGenerator(I_IPMDAR_Settings settings, I_IPMDAR_ObjectGenerator objGenerator, IMSPIntegratedProjectHelper mph, IProgressKeeper pk)
		{
			_settings = settings;
			_objGenerator = objGenerator;
			_mph = mph;
			_pk = pk;
		}

		public SchedulePerformanceDataset CreateSchedulePerformanceDataSet(Project prj)
		{
			_pk.SetMessage("Creating Schedule Performance Dataset...");
			_pk.Value = 0;
			_pk.Max = GetProgressKeeperMax(prj);

			var spd = new SchedulePerformanceDataset();
			// Without this clear, a second call on the same instance would skip any task calendar
			// seen in an earlier run.
			_addedCalendarGuids.Clear();

			GetDatasetMetadata(spd);

			if (_settings.CreateSoureceSoftwareMetadataFile)
			{
				spd.SourceSoftwareMetadata = _objGenerator.CreateSourceSoftwareMetadataObj();
			}

			// Calendars come before tasks so base calendar guids are already recorded when task
			// calendars are checked, and resources come before tasks because assignments are
			// gathered only when spd.Resources is non-empty.
			GetProjectLevelInfo(prj, spd);
			GetCalendarInfo(prj, spd);
			GetResourceInfo(prj, spd);
			GetTaskInfo(prj, spd);

			return spd;
		}

		/// <summary>
		/// Sums base calendars, active tasks from the same task array GetTaskInfo walks, and the
		/// project's own resources; e.g. 3 calendars, 40 active tasks and 10 resources give a
		/// maximum of 53.
		/// </summary>
		private int GetProgressKeeperMax(Project prj)
		{
			var max = 0;

			max += prj.BaseCalendars.Count;

			max += MSPTaskUtilities.GetTaskArray(prj, _settings.ExportOption).Where(t => t.IsActive()).Count();

			max += prj.Resources.Count;

			return max;
		}

		private void GetDatasetMetadata(SchedulePerformanceDataset spd)
		{
			if (_settings.CreateDatasetMetadataFile)
			{
				// The normalizations below act on the object returned by Clone, not on the
				// settings property itself.
				spd.DatasetMetadata = (IPMDAR_DatasetMetadataModel)_settings.DatasetMetadata.Clone();

				// Reflection finds every writable string property whose value is an empty string
				// and sets it to null; null and non-empty values are left alone.
				spd.DatasetMetadata
					.GetType()
					.GetProperties()
					.Where(p => p.PropertyType == typeof(string) && p.CanWrite)
					.Where(p => (string)p.GetValue(spd.DatasetMetadata) == string.Empty)
					.ToList()
					.ForEach(p => p.SetValue(spd.DatasetMetadata, null));

				// NONE counts as no code type, and with no code type the code is dropped too, so
				// ContractorIDCode survives only beside a real type.
				if (spd.DatasetMetadata.ContractorIDCodeTypeID == Enums.ContractorIDCodeType.NONE)
				{
					spd.DatasetMetadata.ContractorIDCodeTypeID = null;
				}

				if (spd.DatasetMetadata.ContractorIDCodeTypeID == null)
				{
					spd.DatasetMetadata.ContractorIDCode = null;
				}

				// The acceptance date is kept only when EVMSAccepted is true; null or false both
				// clear it.
				if (spd.DatasetMetadata.EVMSAccepted == null || spd.DatasetMetadata.EVMSAccepted == false)
				{
					spd.DatasetMetadata.EVMSAcceptanceDate = null;
				}
			}
		}

		private void GetProjectLevelInfo(Project prj, SchedulePerformanceDataset spd)
		{
			try
			{
				if (_settings.CreateProjectScheduleDataFile)
				{
					spd.ProjectScheduleData = _objGenerator.CreateProjectScheduleDataObj(prj);
				}

				if (_settings.CreateProjectCustomFieldDefinitionsFile)
				{
					spd.ProjectCustomFieldDefinitions = GetCustomFieldDefinitions(_settings.ProjectCustomFieldDefinitions, prj.GetApplication());
				}

				// Relies on ProjectCustomFieldDefinitions having been filled by the step above;
				// with no definitions, no values are gathered.
				if (_settings.CreateProjectCustomFieldValuesFile && spd.ProjectCustomFieldDefinitions.Any())
				{
					GetCustomFieldValues(_settings.ProjectCustomFieldDefinitions, prj, _objGenerator.CreateProjectCustomFieldValue, spd.ProjectCustomFieldValues);
				}
			}
			catch (Exception)
			{
				// Any failure in the project-level steps becomes SPDProjectDataException; the
				// caught exception is not attached.
				throw new SPDProjectDataException();
			}
		}

		private void GetTaskInfo(Project prj, SchedulePerformanceDataset spd)
		{
			if (_settings.CreateTaskCustomFieldDefinitionsFile)
			{
				spd.TaskCustomFieldDefinitions = GetCustomFieldDefinitions(_settings.TaskCustomFieldDefinitions, prj.GetApplication());
			}

			// Reflection picks the task custom field slots typed for PjField that have a field
			// constant; each active task gets one value per slot in the loop below.
			var fieldDefList = _settings.TaskCustomFieldDefinitions
				.GetType()
				.GetProperties()
				.Where(p => p.PropertyType == typeof(IPMDAR_CustomFieldDefinitionSettings<PjField>))
				.Select(p => p.GetValue(_settings.TaskCustomFieldDefinitions) as IPMDAR_CustomFieldDefinitionSettings<PjField>)
				.Where(f => f.FieldConstant != null).ToList();

			var tList = MSPTaskUtilities.GetTaskArray(prj, _settings.ExportOption);

			// Only active tasks are exported, matching the count used for the progress maximum.
			tList = tList.Where(t => t.IsActive()).ToArray();

			foreach (var t in tList)
			{
				var taskID = _objGenerator.GetTaskUID(t);

				try
				{
					if (_settings.CreateTasksFile)
					{
						spd.Tasks.Add(_objGenerator.CreateTaskObj(t, taskID));
					}

					if (_settings.CreateTaskScheduleDataFile)
					{
						spd.TaskScheduleData.Add(_objGenerator.CreateTaskScheduleDataObj(t, taskID));
					}

					// Runs whatever the calendar flags are, so task calendars are still tracked in
					// _addedCalendarGuids.
					CheckTaskCalendar(spd, t);

					if (_settings.CreateTaskOutlineStructureFile)
					{
						spd.TaskOutlineStructure.Add(_objGenerator.CreateTaskOutlineNodeObj(t, taskID));
					}

					// A task can yield up to three constraint rows: its constraint when it is not
					// ASAP, a deadline, and a positive leveling delay; e.g. a must-start-on task
					// with a deadline and no delay gives two.
					if (_settings.CreateTaskContraintsFile)
					{
						if ((PjConstraint)t.ConstraintType != PjConstraint.pjASAP)
						{
							spd.TaskConstraints.Add(_objGenerator.CreateTaskConstraintObj(t, taskID));
						}

						if (t.HasDate(PjField.pjTaskDeadline))
						{
							spd.TaskConstraints.Add(_objGenerator.CreateTaskConstraintDeadlineObj(t, taskID));
						}

						if (t.LevelingDelay > 0)
						{
							spd.TaskConstraints.Add(_objGenerator.CreateTaskConstraintLevelingDelayObj(t, taskID));
						}
					}

					if (_settings.CreateTaskRelationshipsFile)
					{
						// The whole filtered task list is passed so relationships can be checked
						// against the exported set.
						GetTaskRelationships(spd, t, taskID, tList);
					}

					if (_settings.CreateTaskCustomFieldValuesFile && fieldDefList.Count > 0)
					{
						foreach (var fieldDef in fieldDefList)
						{
							spd.TaskCustomFieldValues.Add(_objGenerator.CreateTaskCustomFieldValue(t, taskID, fieldDef.CustomFieldID, fieldDef.FieldConstant.Value));
						}
					}
				}
				catch (Exception)
				{
					// Wraps any failure with the task UID from _mph, replacing the original
					// exception.
					throw new SPDTaskDataException(_mph.GetTaskUID(t));
				}

				// Outside the try, so assignment failures surface as SPDAssignmentException from
				// GetResourceAssignments rather than as a task error.
				if (_settings.CreateResourceAssignmentsFile && spd.Resources.Any())
				{
					GetResourceAssignments(spd, t, taskID);
				}

				// One progress step per active task, whatever its flags produced.
				_pk.IncrementProgressValue(1);
			}
		}

		/// <summary>
		/// Runs on every exported task, so a task calendar that is not a base calendar is added the
		/// first time it is seen. The check compares against spd.Calendars and the calendars
		/// already passed to AddCalendarDataToSPD, so each calendar is added only once.
		/// </summary>
		private void CheckTaskCalendar(SchedulePerformanceDataset spd, Task t)
		{
			// Calendar IDs already in the dataset are compared to the task calendar's Guid; when
			// the calendars file is off this array is empty and _addedCalendarGuids alone stops
			// repeats.
			var calGuids = spd.Calendars.Select(cal => cal.ID).ToArray();

			var c = t.TaskCalendar();

			if (!calGuids.Contains(c.Guid) && !_addedCalendarGuids.Contains(c.Guid))
			{
				AddCalendarDataToSPD(spd, c);
			}
		}

		private void GetResourceAssignments(SchedulePerformanceDataset spd, Task t, string taskID)
		{
			var assignList = t.Assignments.ToArray();

			foreach (Assignment a in assignList)
			{
				try
				{
					spd.ResourceAssignments.Add(_objGenerator.CreateResourcesAssignmentObj(a, taskID));
				}
				catch (Exception)
				{
					// The exception carries the task UID and the resource name of the failing
					// assignment.
					throw new SPDAssignmentException(_mph.GetTaskUID(t), a.ResourceName);
				}
			}
		}

		private void GetTaskRelationships(SchedulePerformanceDataset spd, Task t, string taskID, Task[] tList)
		{
			HashSet<int> taskSet = null;

			// When ExportOption is AllTasks, GetTaskArray has already filtered the list, so no set is
			// built and taskSet stays null.
			if (_settings.ExportOption != OperationOption.AllTasks)
			{
				// If the ExportOption is != AllTasks then there was no task list filtering done in GetTaskArray above, 
				// so we need to filter out any relationships to/from tasks that weren't exported...
				taskSet = new HashSet<int>(tList.Select(x => x.UniqueID));
			}

			// A task's dependency list holds links in both directions; only those where this task
			// is the To end are kept, so each relationship is recorded on its successor.
			var thisTaskId = _mph.GetTaskUID(t);

			var depList = t.TaskDependencies.ToArray();

			foreach (TaskDependency td in depList)
			{
				if (_mph.GetTaskUID(td.To) == thisTaskId)
				{
					Task predTask = null;

					// An external predecessor is resolved through _mph to its source task; if that
					// yields null the link is dropped.
					if (td.From.ExternalTask == true)
					{
						predTask = _mph.GetExternalDependencySourceTask(td, true);
					}
					else
					{
						predTask = td.From;
					}

					if (predTask != null)
					{
						// Filter out relationships with predecessor tasks that weren't included in the SPD. For example, 
						// in cases where hammocks were used, it may appear that there is a predecessor for a selected task
						// that exports the SPD, but if that predecessor is not in the list of tasks that are exported in the
						// SPD, then it is not an actual predecessor from a PMDAR perspective.
						if (_settings.ExportOption == OperationOption.AllTasks || taskSet != null && taskSet.Contains(_mph.GetTaskUID(predTask)))
						{
							spd.TaskRelationships.Add(_objGenerator.CreateTaskRelationshipObj(predTask, taskID, td));
						}
					}
				}
			}
		}

		private void GetResourceInfo(Project prj, SchedulePerformanceDataset spd)
		{
			var app = prj.GetApplication();

			if (_settings.CreateResourceCustomFieldDefinitioinsFile)
			{
				spd.ResourceCustomFieldDefinitions = GetCustomFieldDefinitions(_settings.ResourceCustomFieldDefinitions, app);
			}

			// Same reflection as for tasks: resource slots typed for PjField with a field constant
			// set.
			var fieldDefList = _settings.ResourceCustomFieldDefinitions
				.GetType()
				.GetProperties()
				.Where(p => p.PropertyType == typeof(IPMDAR_CustomFieldDefinitionSettings<PjField>))
				.Select(p => p.GetValue(_settings.ResourceCustomFieldDefinitions) as IPMDAR_CustomFieldDefinitionSettings<PjField>)
				.Where(f => f.FieldConstant != null).ToList();

			Resource[] resourcesArray;

			// With subprojects, the master's resources come first, followed by each subproject
			// source project's resources; this step removes no duplicates.
			if (prj.Subprojects.Count > 0)
			{
				var tempList = new List<Resource>();
				tempList.AddRange(prj.Resources.ToArray());

				foreach (Subproject sp in prj.Subprojects)
				{
					tempList.AddRange(sp.SourceProject.Resources.ToArray());
				}

				resourcesArray = tempList.ToArray();
			}
			else
			{
				resourcesArray = prj.Resources.ToArray();
			}

			foreach (Resource r in resourcesArray)
			{
				// Null entries are skipped and do not advance progress.
				if (r != null)
				{
					var resouceID = _objGenerator.GetResourceUID(r);

					try
					{
						if (_settings.CreateResourcesFile)
						{
							spd.Resources.Add(_objGenerator.CreateResourcesObj(r, resouceID));
						}

						if (_settings.CreateResourceCustomFieldValuesFile && fieldDefList.Count > 0)
						{
							foreach (var fieldDef in fieldDefList)
							{
								spd.ResourceCustomFieldValues.Add(_objGenerator.CreateResourceCustomFieldValue(r, resouceID, fieldDef.CustomFieldID, fieldDef.FieldConstant.Value));
							}
						}
					}
					catch (Exception)
					{
						// The resource's UniqueID identifies the failure; the caught exception is
						// not attached.
						throw new SPDResourceDataException(r.UniqueID);
					}

					_pk.IncrementProgressValue(1);
				}
			}
		}

		private void GetCalendarInfo(Project prj, SchedulePerformanceDataset spd)
		{
			foreach (Calendar c in prj.BaseCalendars)
			{
				AddCalendarDataToSPD(spd, c);
				_pk.IncrementProgressValue(1);
			}
		}

		private void AddCalendarDataToSPD(SchedulePerformanceDataset spd, Calendar c)
		{
			// Recorded before any record is built, so the calendar counts as added even when every
			// calendar flag is off.
			_addedCalendarGuids.Add(c.Guid);

			try
			{
				if (_settings.CreateCalendarsFile)
				{
					spd.Calendars.Add(_objGenerator.CreateIPMDARCalendarObj(c));
				}

				if (_settings.CreateCalendarWorkshiftsFile)
				{
					spd.CalendarWorkshifts.AddRange(_objGenerator.CreateCalendarWorkshiftObjs(c));
				}

				if (_settings.CreateCalendarExceptionsFile)
				{
					// CalendarExceptionComparer removes duplicates within this calendar's
					// exceptions only, not across calendars.
					spd.CalendarExceptions.AddRange(_objGenerator.CreateCalendarExceptionObjs(c).Distinct(new CalendarExceptionComparer()));
				}
			}
			catch (Exception)
			{
				throw new SPDCalendarDataException(c.Name);
			}
		}

		/// <summary>
		/// One definition per slot that has a field: a Project field under its name in the project, a document property under its description.
		/// </summary>
		private List<IPMDAR_CustomFieldDefinition> GetCustomFieldDefinitions<T>(IPMDAR_CustomFieldDefinitionsSettings<T> customFieldDefSettings, Application app) where T : struct, IConvertible
		{
			return customFieldDefSettings.GetType().GetProperties()
				.Select(p => p.GetValue(customFieldDefSettings) as IPMDAR_CustomFieldDefinitionSettings<T>)
				.Where(f => f?.FieldConstant != null)
				.Select(f => new IPMDAR_CustomFieldDefinition(f.CustomFieldID)
				{
					Name = f.FieldConstant.Value is PjField pjField ? app.FixedFieldConstantToFieldName(pjField) : ((Enum)(object)f.FieldConstant.Value).DescriptionAttr(),
					Comments = f.Comments
				}).ToList();
		}

		/// <summary>
		/// Reads every property of the settings object as a T1 slot and, for each with a field
		/// constant, appends the delegate's result for the item; the project step uses it with the
		/// project as the item.
		/// </summary>
		private void GetCustomFieldValues<T1, T2, T3>(IPMDAR_CustomFieldDefinitionsSettings<T1> customFieldDefSettings, T2 item, Func<T2, Enums.IPMDARCustomFieldID, T1, T3> del, List<T3> customFieldVals) where T1 : struct, IConvertible
		{
			var fieldDefList = customFieldDefSettings
				.GetType()
				.GetProperties()
				.Select(p => p.GetValue(customFieldDefSettings) as IPMDAR_CustomFieldDefinitionSettings<T1>)
				.ToList();

			foreach (var fieldDef in fieldDefList)
			{
				if (fieldDef.FieldConstant != null)
				{
					customFieldVals.Add(del(item, fieldDef.CustomFieldID, fieldDef.FieldConstant.Value));
				}
			}
		}

	}
}
