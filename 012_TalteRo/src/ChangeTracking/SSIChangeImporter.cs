/*
 * Applies tracked schedule changes to a Microsoft Project plan through COM interop. The changes
 * cover added and deleted tasks, field edits, links, resource assignments, and baseline or interim
 * plan saves and clears. The shared state is _uidDictionary, which maps tracking UID strings to
 * native task UniqueIDs, and every Accept method finds its tasks through GetTaskFromTrackingUID.
 * The expected order is to set ImportingProject, load the map, then accept changes, calling
 * UpdateChangesAfterAddedTask whenever an added task's tracking UID changes. Each Accept method
 * checks its preconditions, makes the interop calls and reports through Success or Fail, which
 * also set the change's Accepted flag.
 */
using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using Microsoft.Practices.ObjectBuilder2;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using Prism.Mvvm;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using CyraVik.Common;

namespace TalteRo.ChangeTracking
{
    public class SSIChangeImporter : BindableBase, ISSIChangeImporter, ISSIChangeTrackingTool<ChangeImporterSettings>, IDisposable
    {
        /// <summary>
        /// Supplies the custom field names used to read tracking UIDs, plus the task and assignment
        /// fields that field edits must leave alone.
        /// </summary>
        ChangeImporterSettings _settings;
        public ChangeImporterSettings Settings
        {
            get { return _settings; }
            set { SetProperty(ref _settings, value); }
        }

        /// <summary>
        /// Assigning this raises PropertyChanged, which recomputes FirstTimeUsing and passes the
        /// project to Settings in SSIChangeImporter_PropertyChanged.
        /// </summary>
        Project _importingProject;
        public Project ImportingProject
        {
            get { return _importingProject; }
            set { SetProperty(ref _importingProject, value); }
        }

        /// <summary>
        /// True when the importing project lacks the "ChangeImport_TrackingUID" custom property; it
        /// is recomputed each time ImportingProject changes.
        /// </summary>
        public bool FirstTimeUsing { get; private set; }

        /// <summary>
        /// The map is created first so LoadUidDictionary can run as soon as Settings reports a
        /// field change. It stays empty until then or until LoadUidDictionary is called directly.
        /// The own handler is attached before Settings is assigned, but it reacts only to
        /// ImportingProject, so assigning Settings triggers nothing here.
        /// </summary>
        public SSIChangeImporter(IAldeTix ssiApp, IMSPApp mspApp)
        {
			_uidDictionary = new Dictionary<string, int>();
            PropertyChanged += SSIChangeImporter_PropertyChanged;
            Settings = new ChangeImporterSettings(ssiApp, mspApp.Application.ActiveProject);

            Settings.PropertyChanged += Settings_PropertyChanged;
        }

        /// <summary>
        /// Rebuilds the map when the tracking field changes, because every key in it was read from
        /// the previous field.
        /// </summary>
        private void Settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(Settings.TrackingUniqueIDField))
            {
                LoadUidDictionary();
            }
        }

        private void SSIChangeImporter_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(ImportingProject))
            {
                FirstTimeUsing = !ImportingProject.DoesCustomPropertyExist("ChangeImport_TrackingUID");
                Settings.SetProject(ImportingProject);
            }
        }

		/// <summary>
		/// Maps each tracking UID to the native UniqueID of its task. Keys come from
		/// Settings.TrackingUniqueIDField, or from the UniqueID text when that field is blank. A
		/// task missing from this map cannot be found by any Accept method, even if it exists in
		/// the project.
		/// </summary>
		Dictionary<string, int> _uidDictionary;

		/// <summary>
		/// Clears and refills the map from every non-null task. Example: task 12 whose field reads
		/// "T-5" gives "T-5" → 12, and task 13 with an empty field gives "13" → 13. When two tasks
		/// share a value, the first one enumerated keeps the key and the other cannot be reached by
		/// tracking UID. Does nothing while no project is set.
		/// </summary>
		public void LoadUidDictionary()
		{
			if (ImportingProject == null) return;
			_uidDictionary.Clear();

			foreach (Task task in ImportingProject.Tasks)
			{
				if (task != null)
				{
					string trackingUID = task.GetField(Settings.TrackingUniqueIDField);
					if (string.IsNullOrEmpty(trackingUID))
					{
						trackingUID = task.UniqueID.ToString();
					}

					if (!_uidDictionary.ContainsKey(trackingUID))
					{
						_uidDictionary.Add(trackingUID, task.UniqueID);
					}
				}
			}
		}

		/// <summary>
		/// Rewrites every other pending change that still refers to oldTrackingUID so that it
		/// points at the added task's current IDs. Only added tasks, dependencies and selected-task
		/// snapshots are touched, and other change kinds are passed over.
		/// </summary>
		public void UpdateChangesAfterAddedTask(IEnumerable<IAcceptableTrackedChange> changes, AddedPrjTask addedTask, string oldTrackingUID)
		{
			foreach (var change in changes)
			{
				// The change that produced the new UID is skipped so it is not compared against
				// itself.
				if (change == addedTask) continue;
				if (change is AddedPrjTask addedPrjTask)
				{
					// Example: a pending added task meant to sit below old UID "A" gets
					// AboveTrackingUniqueID "104" once the accepted task's UID becomes "104".
					// AcceptAddedTask can then find the row to insert beneath.
					if (addedPrjTask.AboveTrackingUniqueID == oldTrackingUID)
					{
						addedPrjTask.AboveTrackingUniqueID = addedTask.TrackingUniqueID;
					}

					// Only pasted tasks use PastedTrackingUniqueID, which locates the source row
					// to copy.
					if (addedPrjTask.AddedFromPaste)
					{
						if (addedPrjTask.PastedTrackingUniqueID == oldTrackingUID)
						{
							addedPrjTask.PastedTrackingUniqueID = addedTask.TrackingUniqueID;
						}
					}
				}
				else if (change is ITrackedPrjDependency prjDep)
				{
					// Both the native UniqueID and the tracking UID are passed on, so later link
					// lookups resolve to the newly added task.
					if (prjDep.TrackingUniqueID == oldTrackingUID)
					{
						prjDep.UpdateUniqueIDs(addedTask.NativeUniqueID, addedTask.TrackingUniqueID);
					}
				}
				else if (change is ITrackedSnapshot trackedSnapshot)
				{
					// Only snapshots limited to selected tasks carry UID sets, so all-task
					// snapshots have nothing to rewrite.
					if (trackedSnapshot.ForType == MSPSelectionOption.SelectedTasks)
					{
						// update TrackingUniqueIDsSnapshotted
						UpdateSnapshotTrackingUid(trackedSnapshot.TrackingUniqueIDsSnapshotted, oldTrackingUID, addedTask.TrackingUniqueID);

						// update TrackingUniqueIDsToSnapshot
						UpdateSnapshotTrackingUid(trackedSnapshot.TrackingUniqueIDsToSnapshot, oldTrackingUID, addedTask.TrackingUniqueID);
					}
				}
			}
		}

		/// <summary>
		/// Swaps old for new only when old is present. If new is already in the set, Add does
		/// nothing and the set ends up one entry smaller.
		/// </summary>
		private static void UpdateSnapshotTrackingUid(HashSet<string> trackingUids, string oldTrackingUID, string newTrackingUid)
		{
			if (trackingUids.Contains(oldTrackingUID))
			{
				trackingUids.Remove(oldTrackingUID);
				trackingUids.Add(newTrackingUid);
			}
		}

		/// <summary>
		/// A change already marked Accepted fails instead of deleting a second time. The task is
		/// found through the map, and the map entry for this UID is not removed after the delete.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptDeletedTask(DeletedPrjTask trackedDeletedTask)
		{
			if (trackedDeletedTask == null) throw new NullReferenceException("trackedDeletedTask was null");
			if (trackedDeletedTask.Accepted) return Fail(trackedDeletedTask, "Task has already been deleted");
			var taskToDelete = GetTaskFromTrackingUID(trackedDeletedTask.TrackingUniqueID);
			if (taskToDelete == null) return Fail(trackedDeletedTask, "Task does not exist in the project");

			try
			{
				// Any exception from the delete call becomes a failure result, which also sets
				// Accepted to false.
				taskToDelete.Delete();
				return Success(trackedDeletedTask, "Task successfully deleted");
			}
			catch (Exception)
			{
				return Fail(trackedDeletedTask, "An error occured when attempting to delete the task.");
			}
		}

		/// <summary>
		/// Fails without touching the project when contingencies are pending, no project is set, or
		/// the tracking UID already resolves to a task. Otherwise it inserts the task, either fresh
		/// or by copy and paste, and fixes its outline level. It then settles the task's tracking
		/// UID, records it in the map and on the change, and selects the task.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptAddedTask(AddedPrjTask trackedAddedTask)
		{
			if (trackedAddedTask == null) throw new NullReferenceException("trackedAddedTask was null");
			if (!trackedAddedTask.CanAccept) return Fail(trackedAddedTask, "Not all contingencies have been accepted, change cannot be made");
			if (ImportingProject == null) return Fail(trackedAddedTask, "Project is null");

			var existingTask = GetTaskFromTrackingUID(trackedAddedTask.TrackingUniqueID);
			if (existingTask != null) return Fail(trackedAddedTask, "Task has already been added into the project");

			// Get row number
			int rowNum;
			// The new row goes directly below the above task, so an above task with ID 7 gives
			// rowNum 8. Without an above task, rowNum is Tasks.Count + 1, so 20 tasks give row 21.
			var aboveTask = GetTaskFromTrackingUID(trackedAddedTask.AboveTrackingUniqueID);
			short aboveTaskOutlineLevel = 0;
			if (aboveTask != null)
			{
				// Retrive row number of the Above Task 
				rowNum = aboveTask.ID + 1;
				aboveTaskOutlineLevel = aboveTask.OutlineLevel;
			}
			else
			{
				rowNum = ImportingProject.Tasks.Count + 1;
			}


			// add to above task
			Task addedTask;
			AttemptedAcceptedChangeResult result = null;
			// Add the task 
			if (trackedAddedTask.AddedFromPaste)
			{
				addedTask = AddTaskFromCopyPaste(rowNum, trackedAddedTask, out result);
			}
			else
			{
				addedTask = AddTasOrganically(rowNum, trackedAddedTask, out result);
			}

			// The helper's Fail call has already produced the message returned here.
			if (addedTask == null) // Adding in the task failed 
			{
				trackedAddedTask.Accepted = false;
				return result;
			}

			// Update TaskOutlineLevel if Parent task is not null 
			if (aboveTask != null)
			{
				// The level is relative to the above task. An above task at level 2 with offset 1
				// gives level 3, one step under it, and offset 0 gives a sibling. No adjustment is
				// made when there is no above task.
				var newTaskOutlineLevel = (short)(aboveTaskOutlineLevel + trackedAddedTask.OutlineLevelRelativeToAboveTask);
				if (addedTask.OutlineLevel != newTaskOutlineLevel )
				{
					addedTask.OutlineLevel = newTaskOutlineLevel;
				}
			}

			// The field is re-read after a recalculation when it shows "#ERROR" or a value already
			// in the map. If it is still blank or taken, the UniqueID text is used, so a task with
			// UniqueID 57 becomes "57". The final add is skipped when even that text is already a
			// key, so Add never meets a duplicate.
			var trackingUid = addedTask.GetField(Settings.TrackingUniqueIDField);
			if (trackingUid == "#ERROR" || _uidDictionary.ContainsKey(trackingUid))
			{
				// field does not exist - update it
				addedTask.GetApplication().CalculateProject();
				trackingUid = addedTask.GetField(Settings.TrackingUniqueIDField);
			}
			var uniqueId = addedTask.UniqueID;
			if (String.IsNullOrWhiteSpace(trackingUid) || _uidDictionary.ContainsKey(trackingUid))
			{
				trackingUid = uniqueId.ToString();
			}

			if (!_uidDictionary.ContainsKey(trackingUid))
			{
				_uidDictionary.Add(trackingUid, uniqueId);
			}
			

			// Passes the native UniqueID and the chosen tracking UID to the tracked change before
			// Success marks it accepted.
			trackedAddedTask.UpdateUniqueIDs(uniqueId, trackingUid);

			// Selecting the Task 
			addedTask?.Select();

			return Success(trackedAddedTask, "Task has been added to the project");
		}


		/// <summary>
		/// Creates a plain task at rowNum, named with its tracking UID for now. Any exception
		/// yields null together with a failure result. On success, AcceptAddedTask replaces this
		/// result with its own.
		/// </summary>
		private Task AddTasOrganically(int rowNum, AddedPrjTask trackedAddedTask, out AttemptedAcceptedChangeResult result)
		{
			var name = trackedAddedTask.TrackingUniqueID;
			Task task;
			try
			{


				task = ImportingProject.Tasks.Add(name, rowNum);
				result = Success(trackedAddedTask, "Task successfully added.");
			}
			catch (Exception e)
			{
				result = Fail(trackedAddedTask, "An error occurred when attempting to add the task.");
				task = null;
			}

			return task;
		}

		/// <summary>
		/// Duplicates an existing task through the clipboard by selecting and copying the source
		/// row found by PastedTrackingUniqueID, then selecting the target row and pasting. A normal
		/// task view is applied first when the active view is not one, since the selection and edit
		/// commands act on the active view. Returns null with a failure result when anything goes
		/// wrong.
		/// </summary>
		private Task AddTaskFromCopyPaste(int rowNum, AddedPrjTask trackedAddedTask, out AttemptedAcceptedChangeResult result)
		{
			var taskToCopy = GetTaskFromTrackingUID(trackedAddedTask.PastedTrackingUniqueID);
			if (taskToCopy == null)
			{
				result = Fail(trackedAddedTask, "The task to be copied could does not exist in the project. Task cannot be added.");
				return null;
			}

			if (!ImportingProject.IsActiveViewANormalTaskView())
			{
				ImportingProject.ApplyFirstNormalTaskView();
			}

			var application = ImportingProject.GetApplication(); 
			// COPY 
			taskToCopy.Select();
			application.EditCopy();
			// PASTE
			// Make sure the selection is on Parent Task
			try
			{
				// Tasks[rowNum] looks the task up by ID. If that lookup throws, the row is
				// selected by its number instead.
				ImportingProject.Tasks[rowNum].Select();

			}
			catch (Exception e)
			{
				application.SelectRow(rowNum, false);
			}
			application.EditPaste();

			// Make sure paste task is not the same as the copied task (error protection)
			Task newTask = null;
			try
			{
				// The first task in the selection after pasting is taken as the new task.
				newTask = application.ActiveSelection.Tasks[1];
			}
			catch (Exception e)
			{
				result = Fail(trackedAddedTask, "An error occurred when attempting to paste the task. Task could not be added.");
				return null;
			}

			// If the selection still holds the copied task itself, nothing new was pasted. The
			// change then fails rather than binding the tracked change to the source task.
			if ( newTask.UniqueID != taskToCopy.UniqueID )
			{
				result = Success(trackedAddedTask, "Task was successfully added");
				return newTask;
			};
			
			result = Fail(trackedAddedTask, "An error occurred when attempting to paste the task. Task could not be added.");
			return null;
		}

		/// <summary>
		/// The bool outcome is dropped and only the result object is returned.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptChangedTaskField(ChangedFieldValue<IEditablePrjTask> changedTaskField)
		{
			TryAcceptChangedField<IEditablePrjTask, PjField>(changedTaskField, Settings.TaskFieldsToIgnore, out var attemptedResult);
			return attemptedResult;
		}

		public AttemptedAcceptedChangeResult AcceptChangedAssignmentField(ChangedFieldValue<IEditablePrjAssignment> changedAssignmentField)
		{
			TryAcceptChangedField<IEditablePrjAssignment, PjAssignmentField>(changedAssignmentField, Settings.AssignmentFieldsToIgnore, out var attemptedResult);
			return attemptedResult;
		}

		/// <summary>
		/// Dispatches on EventType, and any other event type returns null. If a record's EventType
		/// does not match its generic type, the as cast yields null and TryAcceptChangedField
		/// throws NullReferenceException.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptChangedField(IChangedFieldValue changedField)
		{
			AttemptedAcceptedChangeResult result = null;
			if (changedField.EventType == AcceptableChangeType.ChangedTaskField)
			{
				TryAcceptChangedField(changedField as ChangedFieldValue<IEditablePrjTask>, Settings.TaskFieldsToIgnore, out result);
			}
			else if (changedField.EventType == AcceptableChangeType.ChangedAssignmentField)
			{
				TryAcceptChangedField(changedField as ChangedFieldValue<Assignments.IEditablePrjAssignment>, Settings.AssignmentFieldsToIgnore, out result);
			}

			return result;
		}

		/// <summary>
		/// Runs in this order: contingency check, ignore list, task lookup, then the write under a
		/// temporary task type, after which the original type is restored. T2 is the
		/// field-identifier enum of the record kind, either PjField or PjAssignmentField.
		/// </summary>
		private bool TryAcceptChangedField<T1, T2>(ChangedFieldValue<T1> changedField, IEnumerable<T2> fieldsToIgnore, out AttemptedAcceptedChangeResult result)
			where T1 : ITrackedPrjDataSheetRecord
			where T2 : Enum
		{
			if (changedField == null) throw new NullReferenceException("changedField object was null");
			if (!changedField.CanAccept)
			{
				result = Fail(changedField, "Not all contingencies have been accepted, change cannot be made");
				return false;
			}

			result = null;

			var writeToField = (T2)(object)changedField.WriteToField;
			// intValue is the field's numeric value and is used only for the special-case
			// comparison below.
			var intValue = Convert.ToInt32(writeToField);
			if (fieldsToIgnore.Contains(writeToField))
			{
				result = Fail(changedField, "The field attempted to be changed has been chosen to be ignored. You can change this option in the Change Importer Settings dialog.");
				return false;
			}

			Task task;
			if (changedField.EventType == AcceptableChangeType.ChangedTaskField)
			{
				// Assignment edits are applied through the task that owns the assignment, found by
				// that task's tracking UID.
				task = GetTaskFromTrackingUID(((changedField.Parent as IEditablePrjTask).TrackingUniqueID));
			}
			else
			{
				task = GetTaskFromTrackingUID(((changedField.Parent as IEditablePrjAssignment).Parent.TrackingUniqueID));
			}

			if (task == null)
			{
				result = Fail(changedField, "The task which this change applies to does not exist in the project.");
				return false;
			}

			bool success = false;
			// This one field value bypasses the general path and goes to TrySetEffortDrivenField.
			if (intValue == 188743812)
			{
				success = TrySetEffortDrivenField(task, changedField.CurrentValue);
			}
			else
			{
				// Set whenever the task type is changed below, whichever type it is changed to, so
				// the original can be put back after the write.
				bool hadToSwitchToDuration = false;
				var originalFixedType = task.Type;
				if (changedField.EventType == AcceptableChangeType.ChangedTaskField)
				{
					var pjField = (PjField)(object)writeToField;
					switch (pjField)
					{
						// Duration edits are written while the task is fixed-work, so Project
						// keeps work constant while the duration changes. Example: a fixed-units
						// task is switched to fixed work, written, then reset to fixed units.
						case PjField.pjTaskDuration:
						case PjField.pjTaskRemainingDuration:
						case PjField.pjTaskDurationText:
						case PjField.pjTaskScheduledDuration:
							if (originalFixedType != PjTaskFixedType.pjFixedWork)
							{
								task.Type = PjTaskFixedType.pjFixedWork;
								hadToSwitchToDuration = true;
							}
							break;
					}

					success = task.TrySetField2(pjField, changedField.CurrentValue);
				}
				else
				{
					// The assignment is found among the task's assignments by the native UniqueID
					// stored on the tracked assignment, or is null when the task no longer has it.
					var assignment = task.Assignments.ToArray().FirstOrDefault(a => a.UniqueIDWithSeedValueAdded() == (changedField.Parent as IEditablePrjAssignment).NativeUniqueID);
					if (assignment == null)
					{
						result = Fail(changedField, "The assignment which this change applies to does not exist on the task.");
						return false;
					}
					var pjField = (PjAssignmentField)(object)writeToField;
					switch (pjField)
					{
						// Work edits on an assignment are written while the task is
						// fixed-duration, so the task's duration holds during the change.
						case PjAssignmentField.pjAssignmentWork:
						case PjAssignmentField.pjAssignmentRemainingWork:
						case PjAssignmentField.pjAssignmentRegularWork:
						case PjAssignmentField.pjAssignmentOvertimeWork:
						case PjAssignmentField.pjAssignmentRemainingOvertimeWork:
							if (originalFixedType != PjTaskFixedType.pjFixedDuration)
							{
								task.Type = PjTaskFixedType.pjFixedDuration;
								hadToSwitchToDuration = true;
							}
							break;
					}
					success = assignment.SetField(pjField, changedField.CurrentValue);
				}

				// Restores the type only when it was changed, leaving tasks that already had the
				// needed type untouched.
				if (hadToSwitchToDuration)
				{
					task.Type = originalFixedType;
				}
			}
			
			// The writer's bool decides between the success and failure result, and Accepted is
			// set to match.
			if (success)
			{
				result = Success(changedField, "Change successfully made.");
			}
			else
			{
				result = Fail(changedField, "The field could not be set with the changed value.");
			}

			return success;
		}

		/// <summary>
		/// Forces fixed duration, writes the effort-driven flag, and restores the original type in
		/// the finally block even if the write throws. Example: fixed-work → fixed-duration → write
		/// → fixed-work. A task that is already fixed-duration is not retyped.
		/// </summary>
		bool TrySetEffortDrivenField(Task task, string value)
		{
			var originalTaskType = task.Type;
			try
			{
				if (originalTaskType != PjTaskFixedType.pjFixedDuration)
				{
					task.Type = PjTaskFixedType.pjFixedDuration;
				}

				return task.TrySetField2(PjField.pjTaskEffortDriven, value);
			}
			finally
			{
				if (originalTaskType != PjTaskFixedType.pjFixedDuration)
				{
					task.Type = originalTaskType;
				}
			}
		}


		public AttemptedAcceptedChangeResult AcceptAddedDependency(AddedPrjDependency addedDep)
		{
			return AcceptAddedOrDeletedDependency(addedDep);
		}

		public AttemptedAcceptedChangeResult AcceptDeletedDependency(DeletedPrjDependency deletedDependency)
		{
			return AcceptAddedOrDeletedDependency(deletedDependency);
		}

		/// <summary>
		/// Both ends of the link are found by tracking UID. Changes of type IEditablePrjDependency
		/// are linked with their current type and lag, and changes marked Deleted are unlinked.
		/// Direction chooses between the predecessor and successor calls. Any interop exception
		/// becomes a failure result.
		/// </summary>
		private AttemptedAcceptedChangeResult AcceptAddedOrDeletedDependency(ITrackedPrjDependency trackedDependency)
		{
			if (trackedDependency == null) throw new NullReferenceException("trackedDependency object was null");
			if (!trackedDependency.CanAccept) return Fail(trackedDependency, "Not all contingencies have been accepted, change cannot be made");

			var parentTask = GetTaskFromTrackingUID(trackedDependency.Parent.TrackingUniqueID);
			if (parentTask == null) return Fail(trackedDependency, "Parent task does not exist in the project.");
			var proj = parentTask.ProjectObject();
			var dependencyTask = GetTaskFromTrackingUID(trackedDependency.TrackingUniqueID);
			if (dependencyTask == null) return Fail(trackedDependency, "Parent task does not exist in the project.");

			try
			{
				if (trackedDependency is IEditablePrjDependency editablePrjDependency)
				{
					if (trackedDependency.Direction == MSPDependencyDirection.Predecessor)
					{
						parentTask.LinkPredecessors(dependencyTask, editablePrjDependency.CurrentType, editablePrjDependency.CurrentLagString);
					}
					else
					{
						parentTask.LinkSuccessors(dependencyTask, editablePrjDependency.CurrentType,
							editablePrjDependency.CurrentLagString);
					}
				}
					if (trackedDependency.ChangeType == TrackedChangeType.Deleted)
					{
						if (trackedDependency.Direction == MSPDependencyDirection.Predecessor)
						{
							parentTask.UnlinkPredecessors(dependencyTask);
						}
						else
						{
							parentTask.UnlinkSuccessors(dependencyTask);
						}
					}
				return Success(trackedDependency, "Link successfully recreated.");
			}
			catch (Exception e)
			{
				return Fail(trackedDependency, "An error occured when trying to recreate the link.");
			}


		}

		/// <summary>
		/// Edits an existing link in place rather than recreating it. For predecessor direction the
		/// link is found by matching From against the dependency task's UniqueID, and otherwise by
		/// matching To.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptChangedDependency(ChangedPrjDependency changedDependency)
		{
			if (changedDependency == null) throw new NullReferenceException("changedDependency object was null");
			if (!changedDependency.CanAccept) return Fail(changedDependency, "Not all contingencies have been accepted, change cannot be made");

			var task = GetTaskFromTrackingUID(changedDependency.Parent.TrackingUniqueID);
			var dependencyTask = GetTaskFromTrackingUID(changedDependency.TrackingUniqueID);

			if (task == null) return Fail(changedDependency, "The parent of this dependency does not exist in the project.");
			if (dependencyTask == null) return Fail(changedDependency, "the dependency task does not exist in the project.");

			TaskDependency dependency;
			if (changedDependency.Direction == MSPDependencyDirection.Predecessor)
			{
				dependency = task.TaskDependencies.ToArray().FirstOrDefault(pDep => pDep.From.UniqueID == dependencyTask.UniqueID);
			}
			else
			{
				dependency = task.TaskDependencies.ToArray().FirstOrDefault(pDep => pDep.To.UniqueID == dependencyTask.UniqueID);
			}
			if (dependency == null)
			{
				return Fail(changedDependency, "the dependency is no longer connected to the task.");
			}

			try
			{
				// Each property is written only when it differs. Lag is compared as text: the
				// stored minutes are rendered with their LagType in the project's terms and
				// compared with CurrentLagString. Only a mismatch writes the string back into Lag.
				if (dependency.Type != changedDependency.CurrentType) dependency.Type = changedDependency.CurrentType;
				string lagString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(dependency.Lag, dependency.LagType, ImportingProject);
				if (!lagString.Equals(changedDependency.CurrentLagString)) dependency.Lag = changedDependency.CurrentLagString;
				return Success(changedDependency, "Dependency successfully changed.");
			}
			catch (Exception e)
			{
				return Fail(changedDependency, "An error occured when attempting to change the dependency.");
			}
		}

		/// <summary>
		/// Existing assignments are keyed by the resource's tracking UID field, so a resource
		/// already on the task is refused. The resource is then found by native UniqueID, and a
		/// lookup exception counts as missing. The add runs under ExecuteWithFixedDuration. The new
		/// assignment's UniqueIDWithSeedValueAdded is stored on the change, the same form
		/// TryAcceptChangedField uses to match assignments.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptAddedAssignment(AddedPrjAssignment trackedAddedAssignment)
		{
			if (trackedAddedAssignment == null) throw new NullReferenceException("trackedAddedAssignment was null");
			if (!trackedAddedAssignment.CanAccept) return Fail(trackedAddedAssignment, "Not all contingencies have been accepted, change cannot be made");

			var parentTask = GetTaskFromTrackingUID(trackedAddedAssignment.Parent.TrackingUniqueID);
			if (parentTask == null) return Fail(trackedAddedAssignment, "The task which this assignment was added to does not exist in the project.");

			var alreadyAssignedResources = parentTask.Assignments.ToArray()
				.ToDictionary(a => a.Resource.GetField(Settings.ResourceTrackingUniqueIDField), a => a.ResourceUniqueID);
			if (alreadyAssignedResources.TryGetValue(trackedAddedAssignment.ResourceTrackingUniqueID, out var alreadyAssignedResource))
			{
				return Fail(trackedAddedAssignment, "The resource has already been assigned to the task.");
			}

			Resource resourceToAssign;
			try
			{
				resourceToAssign = ImportingProject.Resources.UniqueID[trackedAddedAssignment.ResourceNativeUniqueID];
			}
			catch
			{
				resourceToAssign = null;
			}

			if (resourceToAssign == null) return Fail(trackedAddedAssignment, "The resource to be assigned does not exist in the project.");

			
			return ExecuteWithFixedDuration(trackedAddedAssignment, parentTask, () =>
			{
				try
				{
					var newAssignment = parentTask.Assignments.Add(ResourceID: resourceToAssign.ID);
					trackedAddedAssignment.UpdateNativeUniqueID(newAssignment.UniqueIDWithSeedValueAdded());
					return Success(trackedAddedAssignment, "Assignment successfully added.");
				}
				catch
				{
					return Fail(trackedAddedAssignment, "An error occured when attempting to add the assignment.");
				}
			});
		}

		/// <summary>
		/// Finds the assignment whose resource tracking UID matches the change. No match means the
		/// resource is already off the task, so the change fails without touching the project. The
		/// delete runs under ExecuteWithFixedDuration.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptDeletedAssignment(DeletedPrjAssignment trackedDeletedAssignment)
		{
			if (trackedDeletedAssignment == null) throw new NullReferenceException("trackedDeletedAssignment was null");
			if (!trackedDeletedAssignment.CanAccept) return Fail(trackedDeletedAssignment, "Not all contingencies have been accepted, change cannot be made");

			var parentTask = GetTaskFromTrackingUID(trackedDeletedAssignment.Parent.TrackingUniqueID);
			if (parentTask == null) return Fail(trackedDeletedAssignment, "The task which this assignment was deleted from does not exist in the project.");

			var allAssignment = parentTask.Assignments.ToArray()
				.ToDictionary(a => a.Resource.GetField(Settings.ResourceTrackingUniqueIDField), a => a);
			if (!allAssignment.TryGetValue(trackedDeletedAssignment.ResourceTrackingUniqueID, out var assignmentToDelete))
			{
				// assignment doesn't exist
				return Fail(trackedDeletedAssignment, "The resource has already been removed from the task.");
			}

			return ExecuteWithFixedDuration(trackedDeletedAssignment, parentTask, () =>
			{
				try
				{
					assignmentToDelete.Delete();
					return Success(trackedDeletedAssignment, "Assignment successfully deleted.");
				}
				catch
				{
					return Fail(trackedDeletedAssignment, "An error occured when attempting to delete the assignment.");
				}
			});
		}

		/// <summary>
		/// Runs action with parentTask fixed-duration, so the task's duration holds while
		/// assignments are added or removed. The original type is restored in the finally block,
		/// also when action throws, and the action's result is returned unchanged.
		/// </summary>
		private AttemptedAcceptedChangeResult ExecuteWithFixedDuration<TChange>(TChange trackedChange, Task parentTask, Func<AttemptedAcceptedChangeResult> action)
		{
			var originalType = parentTask.Type;
			if (originalType != PjTaskFixedType.pjFixedDuration)
			{
				parentTask.Type = PjTaskFixedType.pjFixedDuration;
			}

			try
			{
				return action();
			}
			finally
			{
				if (originalType != PjTaskFixedType.pjFixedDuration)
				{
					parentTask.Type = originalType;
				}
			}

		}

		/// <summary>
		/// All three typed entry points share AcceptTrackedSnapshot.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptSetBaselinePlan(TrackedSetBaselinePlan trackedSetBaselinePlan, bool setFilterAndSelect = true)
		{
			return AcceptTrackedSnapshot(trackedSetBaselinePlan, setFilterAndSelect);
		}

		public AttemptedAcceptedChangeResult AcceptSetInterimPlan(TrackedSetInterimPlan trackedSetInterimPlan, bool setFilterAndSelect = true)
		{
			return AcceptTrackedSnapshot(trackedSetInterimPlan, setFilterAndSelect);
		}

		public AttemptedAcceptedChangeResult AcceptClearedInterimPlan(TrackedClearedInterimPlan trackedClearedInterimPlan, bool setFilterAndSelect = true)
		{
			return AcceptTrackedSnapshot(trackedClearedInterimPlan, setFilterAndSelect);
		}

		/// <summary>
		/// When setFilterAndSelect is true, a normal task view is applied. For selected-task
		/// snapshots the view is also filtered to the snapshot's tracking UIDs and everything
		/// visible is selected, so the save or clear acts on exactly those tasks. When it is false,
		/// the current view and selection are used as they are.
		/// </summary>
		public AttemptedAcceptedChangeResult AcceptTrackedSnapshot(ITrackedSnapshot trackedSnapshot, bool setFilterAndSelect = true)
		{
			if (trackedSnapshot == null) throw new NullReferenceException("trackedSetBaselinePlan was null");
			var application = ImportingProject.GetApplication();
			var success = false;
			if (setFilterAndSelect)
			{
				if (!ImportingProject.IsActiveViewANormalTaskView())
				{
					ImportingProject.ApplyFirstNormalTaskView();
				}

				if (trackedSnapshot.ForType == MSPSelectionOption.SelectedTasks)
				{
					// we've got to set the filter and select appropriately
					var uniqueIds = GetSnapshottedTrackingUniqueIdsInProject(trackedSnapshot);
					// Proceeds only when every UID to snapshot maps to a task. For example, 5 UIDs
					// with 4 found fails with guidance to accept added-task changes first.
					if (uniqueIds.Count == trackedSnapshot.TrackingUniqueIDsToSnapshot.Count)
					{
						MSPViewUtilities.FilterTaskViewForUniqueValues(application, Settings.TrackingUniqueIDField, uniqueIds.ToList(), true);
						application.SelectAll();
					}
					else
					{
						var preMessage = $"Some or all of the tasks included the {trackedSnapshot.SnapshotType} Plan do not currently exist in the project.";
						var postMessage = $"\n\nClick the hyperlink text in the Change Description to see the list of tasks that were included in the {trackedSnapshot.SnapshotType} Plan.";
						return Fail(trackedSnapshot, preMessage + "\n\nYou may need to accept added task changes before this action can be performed." + postMessage);
					}
				}
			}

			// forAllValue true makes the save or clear cover all tasks, while false makes it act
			// on the current selection.
			var forAllValue = trackedSnapshot.ForType == MSPSelectionOption.AllTasks;
			var snapshotPrefix = string.Empty;
			try
			{
				// Only SET actions recalculate first, so the stored values reflect the current
				// schedule.
				if (trackedSnapshot.SnapshotAction == SnapshotAction.SET)
				{
					application.CalculateProject();
				}
				// An EventType other than these three leaves success false and snapshotPrefix
				// empty, which produces a failure message with no verb.
				switch (trackedSnapshot.EventType)
				{
					case AcceptableChangeType.SetBaselinePlan:
						snapshotPrefix = "set";
						var trackedSetplan = trackedSnapshot as TrackedSetBaselinePlan;
						// Type.Missing leaves Copy at its default for a baseline save. Interim
						// saves pass their own Copy value and no rollup options.
						success = application.BaselineSave(forAllValue, Type.Missing, trackedSetplan.SnapshotFields, trackedSetplan.RollupToAllSummaryTasks, trackedSetplan.RollupToSelectedSummaryTasks);
						break;
					case AcceptableChangeType.SetInterimPlan:
						snapshotPrefix = "set";
						var trackedSetInterimPlan = trackedSnapshot as TrackedSetInterimPlan;
						success = application.BaselineSave(forAllValue, trackedSetInterimPlan.Copy, trackedSetInterimPlan.SnapshotFields);
						break;
					case AcceptableChangeType.ClearedInterimPlan:
						snapshotPrefix = "clear";
						var trackedClearPlan = trackedSnapshot as TrackedClearedInterimPlan;
						success = application.BaselineClear(forAllValue, trackedClearPlan.SnapshotFields);
						break;
				}
			}
			catch (Exception e)
			{
				success = false;
			}

			if (success)
			{
				// The prefix doubles as the message verb: "set" reads the same in both messages,
				// and "clear" becomes "cleared" only in the success text.
				if (snapshotPrefix == "clear") snapshotPrefix = "cleared";
				return Success(trackedSnapshot, $"{trackedSnapshot.SnapshotType} Plan successfully {snapshotPrefix}");
			}

			return Fail(trackedSnapshot, $"An error occured when attempting to {snapshotPrefix} the {trackedSnapshot.SnapshotType} plan");
		}


		/// <summary>
		/// Success and Fail also set Accepted, so every result returned by an Accept method is
		/// recorded on the change as well. A null change is allowed, and then only the result is
		/// built.
		/// </summary>
		private AttemptedAcceptedChangeResult Success(IAcceptableTrackedChange acceptableChange, string message)
		{
			if (acceptableChange != null) acceptableChange.Accepted = true;
			return new AttemptedAcceptedChangeResult { Success = true, Message = message };
		}

		private AttemptedAcceptedChangeResult Fail(IAcceptableTrackedChange acceptableChange, string message)
		{
			if (acceptableChange != null) acceptableChange.Accepted = false;
			return new AttemptedAcceptedChangeResult { Success = false, Message = message };
		}
		/// <summary>
		/// Resolves a tracking UID in two steps: through the map to a native UniqueID, then through
		/// the Tasks.UniqueID indexer. Returns null when no project is set, the UID is blank, the
		/// UID is absent from the map, or the indexer throws.
		/// </summary>
		public Task GetTaskFromTrackingUID(string trackingUID)
		{
			if (ImportingProject == null || String.IsNullOrWhiteSpace(trackingUID)) return null;
			int taskUniqueId;
			try
			{
				taskUniqueId = _uidDictionary[trackingUID];
			}
			catch (Exception e)
			{
				return null;
			}
			try
			{
				// The task is found by the UniqueID stored in the map.
				return _importingProject.Tasks.UniqueID[taskUniqueId];
			}
			catch (Exception e)
			{
				return null;
			}
		}

		/// <summary>
		/// For selected-task snapshots, returns the snapshot's UIDs that are keys in the map, in
		/// set order. For all-task snapshots, returns every key in the map. Only presence in the
		/// map is checked, not whether the task still exists.
		/// </summary>
		public List<string> GetSnapshottedTrackingUniqueIdsInProject(ITrackedSnapshot trackedSnapshot)
		{
			var res = new List<string>();
			var application = ImportingProject.GetApplication();
			if (trackedSnapshot.ForType == MSPSelectionOption.SelectedTasks)
			{
				trackedSnapshot.TrackingUniqueIDsToSnapshot.ForEach(x =>
				{
					if (_uidDictionary.ContainsKey(x))
					{
						res.Add(x);
					}
				});
			}
			else
			{
				res.AddRange(_uidDictionary.Keys);
			}

			return res;
		}
		/// <summary>
		/// Returns the live map rather than a copy, so a caller that changes it changes what
		/// GetTaskFromTrackingUID resolves.
		/// </summary>
		public Dictionary<string, int> GetUidDictionary()
		{
			return _uidDictionary;
		}

        /// <summary>
        /// Handlers are detached before ImportingProject is cleared, so the null assignment never
        /// reaches SSIChangeImporter_PropertyChanged or Settings.SetProject. Settings is disposed
        /// here as well.
        /// </summary>
        public void Dispose()
        {
			PropertyChanged -= SSIChangeImporter_PropertyChanged;
            Settings.PropertyChanged -= Settings_PropertyChanged;
			Settings.Dispose();
			ImportingProject = null;
        }
    }
}
