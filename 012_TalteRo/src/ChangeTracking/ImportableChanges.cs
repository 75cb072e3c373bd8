/*
 * Prepares a set of tracked plan changes for import into a Microsoft Project plan, pruning or
 * re-addressing every tracked item against the project it will be written to.
 * CleanChangesForImport is the entry point. It stores the project and settings in two fields that
 * every private helper reads. It then cleans added, deleted and changed tasks against a map from
 * tracking UIDs to project UniqueIDs, lets a caller resolve resource mismatches, prunes
 * assignments and snapshots, and renumbers. RemoveDeletedTaskFromTrackedDependencies can be called
 * afterwards to drop dependencies on an accepted deletion, and Clone makes a JSON round-trip copy.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using Newtonsoft.Json;
using Microsoft.Office.Interop.MSProject;
using Microsoft.Practices.ObjectBuilder2;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Importing;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;


namespace TalteRo.ChangeTracking
{
	public class ImportableChanges : TrackedChanges
	{
		/// <summary>
		/// Set only by CleanChangesForImport; every private helper below reads it, so they work
		/// only after that call.
		/// </summary>
		private ChangeImporterSettings _settings;
		private Project _prj;
		
		public ImportableChanges()
		: base()
		{
		}
		
		public void CleanChangesForImport(Project prj, Dictionary<string, int> prjUidDictionary, ChangeImporterSettings settings, Action<IEnumerable<MismatchedResource>> mismatchedResourceResolutionAction)
		{
			if (prj == null || settings == null || prj.Tasks == null)
				return;
			
			// Fields are assigned only after the null checks pass, so an early return leaves any
			// earlier project and settings in place.
			_prj = prj;
			_settings = settings;
			// A null dictionary throws here, since only prj, settings and prj.Tasks are checked
			// above.
			HashSet<string> projectTUIDs = new HashSet<string>(prjUidDictionary.Keys);
			
			// Added tasks are cleaned first so that later steps can treat AddedTasks as final when
			// deciding whether a referenced tracking UID still has a target.
			CleanAddedTasksForImport(prjUidDictionary);
			CleanDeletedTasksForImport(prjUidDictionary);
			CleanChangedTasksForImport(prjUidDictionary);
			
			// Mismatches are resolved before assignments are cleaned, so CleanTrackedAssignments
			// compares against the replacement resources chosen here.
			CheckResourceMismatches(mismatchedResourceResolutionAction);
			
			CleanTrackedAssignments(prjUidDictionary);
			CleanTrackedSnapshots(projectTUIDs);
			RenumberTrackedChanges();
		}
		
		/// <summary>
		/// Resets every target field to the recorded field before remapping, so a second call
		/// starts from the recorded fields rather than an earlier mapping. Only added and changed
		/// assignments are remapped; deleted ones keep their fields.
		/// </summary>
		private void MatchChangedFieldsToSettings(IEditablePrjTask trackedT)
		{
			trackedT.ChangedFieldValues.Values.ForEach(x =>
				x.WriteToField = x.RecordedField);
			
			RemapTrackedFields(trackedT);
			
			if (!trackedT.HasTrackedAssignments)
				return;
			
			List<IEditablePrjAssignment> taskTrackedAssignments = new List<IEditablePrjAssignment>();
			taskTrackedAssignments.AddRange(trackedT.AddedAssignments.Values);
			taskTrackedAssignments.AddRange(trackedT.ChangedAssignments.Values);
			
			foreach (IEditablePrjAssignment trackedA in taskTrackedAssignments)
			{
				trackedA.ChangedFieldValues.Values.ForEach(x =>
					x.WriteToField = x.RecordedField);
				
				RemapTrackedFields(trackedA);
			}
		}
		
		private void RemapTrackedFields<T>(ICanHaveChangedFieldValues<T> trackedDataSheetRecord)
		where T : ITrackedPrjDataSheetRecord
		{
			// Stays empty for any node type other than Task or Assignment, which makes the Count
			// check below return with no change.
			Dictionary<int, int> fieldMapDictionary = new Dictionary<int, int>();
			if (trackedDataSheetRecord.NodeType == TrackedChangeNodeType.Task)
				fieldMapDictionary = _settings.TaskFieldMapDictionary;
			
			if (trackedDataSheetRecord.NodeType == TrackedChangeNodeType.Assignment)
				fieldMapDictionary = _settings.AssignmentFieldMapDictionary;
			
			if (fieldMapDictionary.Count == 0)
				return;
			
			bool fieldsRemapped = false;
			
			foreach (ChangedFieldValue<T> cfv in trackedDataSheetRecord.ChangedFieldValues.Values)
			{
				int mappedFieldConstant;
				if (fieldMapDictionary.TryGetValue(cfv.RecordedField, out mappedFieldConstant))
				{
					cfv.WriteToField = mappedFieldConstant;
					fieldsRemapped = true;
				}
			}
			
			if (!fieldsRemapped)
				return;
			
			// Several recorded fields can map to one target, so entries are grouped by target and
			// the last one in enumeration order wins. For example, with map {100 → 200} and
			// entries recorded for 100 and 200, both now write to 200 and only one survives.
			// Without this step the Add below would throw on the duplicate key.
			List<ChangedFieldValue<T>> cfvList =
				trackedDataSheetRecord.ChangedFieldValues.Values
					.GroupBy(x => x.WriteToField)
					.Select(x => x.Last())
					.ToList();
			
			// The dictionary is rebuilt keyed by the target field, not the recorded field.
			trackedDataSheetRecord.ChangedFieldValues.Clear();
			cfvList.ForEach(x =>
				trackedDataSheetRecord.ChangedFieldValues.Add(x.WriteToField, x));
		}
		
		private void CleanTrackedSnapshots(HashSet<string> trackingUIDsInProject)
		{
			if (_settings.AcceptSetBaselinePlans)
				CleanSpecificTrackedSnapshots(SetBaselinePlans, trackingUIDsInProject);
			
			if (_settings.AcceptSetInterimPlans)
				CleanSpecificTrackedSnapshots(SetInterimPlans, trackingUIDsInProject);
			
			if (_settings.AcceptClearedInterimPlans)
				CleanSpecificTrackedSnapshots(ClearedInterimPlans, trackingUIDsInProject);
		}
		
		private void CleanSpecificTrackedSnapshots<T>(List<T> snapshotList, HashSet<string> trackingUIDsInProject)
		where T : ITrackedSnapshot
		{
			//	Go backwards so we can remove set baselines as they are processed
			for (int i = snapshotList.Count - 1; i >= 0; i--)
			{
				T trackedSnapshot = snapshotList[i];
				
				// The loop reads TrackingUniqueIDsSnapshotted, but removals go to
				// TrackingUniqueIDsToSnapshot. The snapshot is dropped only when that second
				// collection ends up empty.
				if (trackedSnapshot.TrackingUniqueIDsSnapshotted.Count == 0)
					continue;
				
				List<string> tuidsToRemove = new List<string>();
				foreach (string tuid in trackedSnapshot.TrackingUniqueIDsSnapshotted)
				{
					// A tracking UID is kept if it is either an added task still being imported or
					// a task present in the project.
					if (!AddedTasks.ContainsKey(tuid)
					    && !trackingUIDsInProject.Contains(tuid))
						tuidsToRemove.Add(tuid);
				}
				
				tuidsToRemove.ForEach(x =>
					trackedSnapshot.TrackingUniqueIDsToSnapshot.Remove(x));
				
				if (trackedSnapshot.TrackingUniqueIDsToSnapshot.Count == 0)
					snapshotList.RemoveAt(i);
			}
		}
		
		/// <summary>
		/// Added and changed tasks are both gated by the changed-task assignment options here.
		/// </summary>
		private void CleanTrackedAssignments(Dictionary<string, int> prjUidDictionary)
		{
			List<IEditablePrjTask> changedTasks = new List<IEditablePrjTask>();
			changedTasks.AddRange(AddedTasks.Values);
			changedTasks.AddRange(ChangedTasks.Values);
			
			foreach (IEditablePrjTask editableTask in changedTasks)
			{
				if (!editableTask.HasTrackedAssignments)
					continue;
				
				// For an added task, its tracking UID is usually absent from the project map, so
				// this returns an empty map. Its added assignments are then all kept and set to
				// -1.
				Dictionary<string, int> assignmentResourceUIDs = GetTaskAssignmentResourceUniqueIDs(prjUidDictionary, editableTask);
				
				// The comparison flag is true for added assignments, which are dropped when the
				// task already has an assignment for that resource. It is false for deleted and
				// changed assignments, which are dropped when no such assignment exists.
				if (_settings.ChangedTaskImportOptions.AcceptAddedAssignments)
					CleanTaskTrackedAssignments(editableTask.AddedAssignments, assignmentResourceUIDs, true);
				
				if (_settings.ChangedTaskImportOptions.AcceptDeletedAssignments)
					CleanTaskTrackedAssignments(editableTask.DeletedAssignments, assignmentResourceUIDs, false);
				
				if (_settings.ChangedTaskImportOptions.AcceptChangedAssignments)
					CleanTaskTrackedAssignments(editableTask.ChangedAssignments, assignmentResourceUIDs, false);
			}
		}

		private void CheckResourceMismatches(Action<IEnumerable<MismatchedResource>> mismatchedResourceResolutionAction)
		{
			// Nothing is checked when no kind of assignment import is accepted.
			if (!_settings.AddedTaskImportOptions.AcceptAddedAssignments &&
				!_settings.ChangedTaskImportOptions.AcceptAddedAssignments &&
				!_settings.ChangedTaskImportOptions.AcceptDeletedAssignments &&
				!_settings.ChangedTaskImportOptions.AcceptChangedAssignments)
				return;
			
			List<MismatchedResource> mismatchedResources = GetMismatchedResources();
			
			// The callback receives the same MismatchedResource objects that are read below, so
			// any Ignore or SelectedReplacement it sets takes effect. With no callback, the
			// defaults from GetMismatchedResource are applied.
			if (mismatchedResources.Count > 0 && mismatchedResourceResolutionAction != null)
				mismatchedResourceResolutionAction.Invoke(mismatchedResources);
			
			
			// Keys are unique because the list is built from a dictionary keyed by the same
			// resource tracking UID.
			Dictionary<string, MismatchedResource> misMatchResourceDictionary = 
				mismatchedResources.ToDictionary(x => x.RecordedResourceTrackingUID,
				                                 x => x);
			
			// Resolution runs over every assignment collection, including ones whose import option
			// is off.
			foreach (AddedPrjTask addedTask in AddedTasks.Values)
				ResolveResourceMismatches(misMatchResourceDictionary, addedTask.AddedAssignments);
			
			foreach (ChangedPrjTask changedTask in ChangedTasks.Values)
			{
				ResolveResourceMismatches(misMatchResourceDictionary, changedTask.AddedAssignments);
				ResolveResourceMismatches(misMatchResourceDictionary, changedTask.DeletedAssignments);
				ResolveResourceMismatches(misMatchResourceDictionary, changedTask.ChangedAssignments);
			}
		}
		
		private Dictionary<string, int> GetTaskAssignmentResourceUniqueIDs(Dictionary<string, int> prjUidDictionary, IEditablePrjTask editableTask)
		{
			Dictionary<string, int> taskAssignmentResourceUniqueIDs = new Dictionary<string, int>();
			
			Task task = null;
			// The indexer on prjUidDictionary throws for a task with no project UID, and so does a
			// failed lookup in the project. Both fall into the catch and return an empty map.
			try
			{	
				task = _prj.Tasks.UniqueID[prjUidDictionary[editableTask.TrackingUniqueID]];
			}
			catch (System.Exception)
			{
				return taskAssignmentResourceUniqueIDs;
			}
			
			foreach (Assignment assignment in task.Assignments)
			{
				// A resource with a blank tracking field is keyed by its native UniqueID as a
				// string, so tracked assignments must use the same fallback to match.
				string resourceTUID = assignment.Resource.GetField(_settings.ResourceTrackingUniqueIDField);
				if (string.IsNullOrWhiteSpace(resourceTUID))
					resourceTUID = assignment.Resource.UniqueID.ToString();
				
				// A second assignment on the task whose resource has the same key makes Add throw,
				// and this line is outside the try.
				taskAssignmentResourceUniqueIDs.Add(resourceTUID, assignment.UniqueIDWithSeedValueAdded());
			}
			
			return taskAssignmentResourceUniqueIDs;
		}
		
		private void CleanTaskTrackedAssignments<T>(Dictionary<int, T> trackedAssignments, Dictionary<string, int> taskAssignmentResourceUniqueIDs, bool comparison)
		where T : ITrackedPrjAssignment
		{
			List<int> assignmentUIDsToRemove = new List<int>();
			
			foreach (T trackedA in trackedAssignments.Values)
			{
				// Matches on resource tracking UID, not on the assignment's own ID, because native
				// IDs differ between the recorded plan and the target project.
				if (taskAssignmentResourceUniqueIDs.ContainsKey(trackedA.ResourceTrackingUniqueID) == comparison)
				{
					assignmentUIDsToRemove.Add(trackedA.NativeUniqueID);
				}
				else
				{
					// Added assignments get -1. Deleted and changed ones take the UniqueID of the
					// project's existing assignment for the same resource.
					if (trackedA.ChangeType == TrackedChangeType.Added)
					{	trackedA.UpdateNativeUniqueID(-1); }
					else
					{
						int assignmentUID;
						if (taskAssignmentResourceUniqueIDs.TryGetValue(trackedA.ResourceTrackingUniqueID, out assignmentUID))
							trackedA.UpdateNativeUniqueID(assignmentUID);
					}
				}
			}
			
			// Removal is deferred because changing the dictionary while enumerating its Values
			// would throw.
			assignmentUIDsToRemove.ForEach(k =>
				trackedAssignments.Remove(k));
		}
		
		/// <summary>
		/// For each assignment whose resource is in the mismatch map, the assignment is dropped if
		/// Ignore is set. Otherwise it is pointed at the project resource with the selected
		/// replacement's native UniqueID.
		/// </summary>
		private void ResolveResourceMismatches<T>(Dictionary<string, MismatchedResource> misMatchDictionary, Dictionary<int, T> trackedAssignments)
		where T : ITrackedPrjAssignment
		{
			List<int> assignmentUIDsToRemove = new List<int>();
			
			foreach (T trackedA in trackedAssignments.Values)
			{
				MismatchedResource mm;
				if (misMatchDictionary.TryGetValue(trackedA.ResourceTrackingUniqueID, out mm))
				{
					if (mm.Ignore == true)
					{
						assignmentUIDsToRemove.Add(trackedA.NativeUniqueID);
					}
					else
					{
						trackedA.ChangeResourceInfo(_prj.Resources.UniqueID[mm.SelectedReplacement.NativeUniqueID],
						                            _settings.ResourceTrackingUniqueIDField);
					}
				}
			}
			
			assignmentUIDsToRemove.ForEach(k =>
				trackedAssignments.Remove(k));
		}
		
		/// <summary>
		/// Collects each distinct resource referenced by accepted assignment kinds and returns one
		/// entry for every resource that does not cleanly match a project resource.
		/// </summary>
		private List<MismatchedResource> GetMismatchedResources()
		{
			List<MismatchedResource> mrList = new List<MismatchedResource>();
			
			
			IEnumerable<ResourceInfo> resourcesInProject = GetProjectResourceInfo();
			Dictionary<string, ResourceInfo> taskTrackedResourceInfoDictionary = new Dictionary<string, ResourceInfo>();
			
			if (_settings.AddedTaskImportOptions.AcceptAddedAssignments)
			{
				foreach (AddedPrjTask addedTask in AddedTasks.Values)
					AddTrackedAssignmentsToDictionary(taskTrackedResourceInfoDictionary, addedTask.AddedAssignments.Values);
			}
			
			foreach (ChangedPrjTask changedTask in ChangedTasks.Values)
			{
				if (_settings.ChangedTaskImportOptions.AcceptDeletedAssignments)
					AddTrackedAssignmentsToDictionary(taskTrackedResourceInfoDictionary, changedTask.DeletedAssignments.Values);
				if (_settings.ChangedTaskImportOptions.AcceptAddedAssignments)
					AddTrackedAssignmentsToDictionary(taskTrackedResourceInfoDictionary, changedTask.AddedAssignments.Values);
				if (_settings.ChangedTaskImportOptions.AcceptChangedAssignments)
					AddTrackedAssignmentsToDictionary(taskTrackedResourceInfoDictionary, changedTask.ChangedAssignments.Values);
			}

			foreach (ResourceInfo trackedResourceInfo in taskTrackedResourceInfoDictionary.Values)
			{
				MismatchedResource mr = GetMismatchedResource(resourcesInProject, trackedResourceInfo);
				if (mr != null)
					mrList.Add(mr);
			}
			
			return mrList;
		}
		
		/// <summary>
		/// Returns null when exactly one project resource has the same name and the same tracking
		/// UID. A name match with a different tracking UID preselects that resource. No name match
		/// lists every project resource of the same type as a candidate, with none preselected.
		/// Several name matches list them all, with none preselected, even if one has the right
		/// tracking UID.
		/// </summary>
		private MismatchedResource GetMismatchedResource(IEnumerable<ResourceInfo> resourcesInProject, ResourceInfo trackedResourceInfo)
		{
			MismatchedResource mr = new MismatchedResource();
			mr.RecordedResourceTrackingUID = trackedResourceInfo.TrackingUniqueID;
			mr.RecordedResourceName = trackedResourceInfo.ResourceName;
			
			List<ResourceInfo> resourcesWithSameName = resourcesInProject.Where(x => x.ResourceName == trackedResourceInfo.ResourceName).ToList();
			
			if (resourcesWithSameName.Count == 0)
			{
				mr.MismatchReason = MismatchedResourceReason.NoResourcesWithTheSameName;
				
				foreach (Resource resource in _prj.Resources)
				{
					// Null entries, which are blank rows, are skipped, as in
					// GetProjectResourceInfo.
					if (resource != null && resource.Type == trackedResourceInfo.ResourceType)
					{
						ReplacementResource pr = ReplacementResource.FromResource(resource, _settings.ResourceTrackingUniqueIDField);
						mr.PossibleReplacements.Add(pr);
					}
				}
			}
			else if (resourcesWithSameName.Count == 1)
			{
				ResourceInfo existingResourceWithSameName = resourcesWithSameName[0];
				
				if (existingResourceWithSameName.TrackingUniqueID != trackedResourceInfo.TrackingUniqueID)
				{
					mr.MismatchReason = MismatchedResourceReason.NoResourceWithTheSameTrackingUID;
					
					ReplacementResource pr = ReplacementResource.FromResource(_prj.Resources.UniqueID[existingResourceWithSameName.NativeUniqueID],
					                                                          _settings.ResourceTrackingUniqueIDField);
					mr.PossibleReplacements.Add(pr);
					
					mr.SelectedReplacement = pr;
				}
				else
				{	return null; }
			}
			else
			{
				mr.MismatchReason = MismatchedResourceReason.MultipleResourcesWithTheSameName;
				foreach (ResourceInfo resourceInfo in resourcesWithSameName)
				{
					ReplacementResource pr = ReplacementResource.FromResource(_prj.Resources.UniqueID[resourceInfo.NativeUniqueID],
					                                                          _settings.ResourceTrackingUniqueIDField);
					mr.PossibleReplacements.Add(pr);
				}
			}
			
			return mr;
		}
		
		/// <summary>
		/// The first assignment seen for a resource tracking UID supplies its ResourceInfo; later
		/// ones for the same resource are ignored.
		/// </summary>
		private static void AddTrackedAssignmentsToDictionary(Dictionary<string, ResourceInfo> trackedResourceDictionary, IEnumerable<ITrackedPrjAssignment> trackedAsgCollection)
		{
			foreach (ITrackedPrjAssignment trackedA in trackedAsgCollection)
			{	
				if (!trackedResourceDictionary.ContainsKey(trackedA.ResourceTrackingUniqueID))
				{
					ResourceInfo resourceInfo = ResourceInfo.FromTrackedAssignment(trackedA);
					trackedResourceDictionary.Add(trackedA.ResourceTrackingUniqueID, resourceInfo);
				}
			}
		}
		
		private IEnumerable<ResourceInfo> GetProjectResourceInfo()
		{
			List<ResourceInfo> resourcesInProject = new List<ResourceInfo>();
			
			foreach (object resourceObja in _prj.Resources)
			{
				Resource resource = (Resource)resourceObja;
				// A blank row in the resource sheet comes back as null and is skipped.
				if (resource == null)
					continue;
				ResourceInfo resourceInfo = ResourceInfo.FromResource(resource, _settings.ResourceTrackingUniqueIDField);
				resourcesInProject.Add(resourceInfo);
			}
			
			return resourcesInProject;
		}
		
		private void CleanAddedTasksForImport(Dictionary<string, int> trackingUIDsInProject)
		{
			if (!_settings.AddedTaskImportOptions.AcceptAddedTasks)
				return;
			
			// Collected and removed after the loop, because removing from AddedTasks while
			// enumerating it would throw.
			HashSet<string> pastedTrackingUIDsRemoved = new HashSet<string>();
			foreach (AddedPrjTask trackedTask in AddedTasks.Values)
			{
				//	Check for tasks which may have been copy / pasted since the original copy
				if (ShouldRemovePastedTask(trackedTask, trackingUIDsInProject))
				{
					pastedTrackingUIDsRemoved.Add(trackedTask.TrackingUniqueID);
					foreach (AddedPrjTask trackedTask2 in AddedTasks.Values)
					{
						if (trackedTask2.PastedTrackingUniqueID == trackedTask.TrackingUniqueID)
							pastedTrackingUIDsRemoved.Add(trackedTask2.TrackingUniqueID);
					}
					continue;
				}
				
				// -1 is the native UniqueID this class gives every tracked item that has no
				// project counterpart yet.
				trackedTask.UpdateUniqueIDs(-1, trackedTask.TrackingUniqueID);
				MatchChangedFieldsToSettings(trackedTask);
			}
			
			pastedTrackingUIDsRemoved.ForEach(k =>
			                                  AddedTasks.Remove(k));
			
			if (!_settings.AddedTaskImportOptions.AcceptAddedDependencies)
				return;
			
			foreach (AddedPrjTask trackedTask in AddedTasks.Values)
			{
				// An AboveTrackingUniqueID that points to neither a project task nor a surviving
				// added task is cleared rather than left dangling.
				if (trackedTask.AboveTrackingUniqueID != null &&
				    !trackingUIDsInProject.ContainsKey(trackedTask.AboveTrackingUniqueID) &&
				    !AddedTasks.ContainsKey(trackedTask.AboveTrackingUniqueID))
					trackedTask.AboveTrackingUniqueID = null;
				
				// This call also requires the changed-task AcceptChangedDependencies option, so
				// added-task dependencies need both options.
				CleanEditableTaskTrackedDependenciesForImport(trackingUIDsInProject, trackedTask);
			}
		}
		
		private bool ShouldRemovePastedTask(AddedPrjTask addedTask, Dictionary<string, int> trackingUIDsInProject)
		{
			return addedTask.AddedFromPaste
			&& !trackingUIDsInProject.ContainsKey(addedTask.PastedTrackingUniqueID)
			&& !AddedTasks.ContainsKey(addedTask.PastedTrackingUniqueID);
		}

		private void CleanChangedTasksForImport(Dictionary<string, int> projectUniqueIDs)
		{
			if (!_settings.ChangedTaskImportOptions.AcceptChangedTasks)
				return;

			List<string> changedTaskTUIDsRemoved = new List<string>();
			foreach (KeyValuePair<string, ChangedPrjTask> kvp in ChangedTasks)
			{
				int prjUniqueID;
				// A changed task whose tracking UID is not in the project is dropped, since there
				// is nothing to apply the change to.
				if (!projectUniqueIDs.TryGetValue(kvp.Key, out prjUniqueID))
				{
					changedTaskTUIDsRemoved.Add(kvp.Key);
					continue;
				}

				kvp.Value.UpdateUniqueIDs(prjUniqueID, kvp.Key);
				MatchChangedFieldsToSettings(kvp.Value);
				CleanEditableTaskTrackedDependenciesForImport(projectUniqueIDs, kvp.Value);

				// Checked after remapping and dependency cleanup, so a task whose tracked changes
				// were all pruned is dropped as well.
				if (!kvp.Value.HasAnyDifferences)
					changedTaskTUIDsRemoved.Add(kvp.Key);
			}
			
			changedTaskTUIDsRemoved.ForEach(k =>
			                                ChangedTasks.Remove(k));
		}
		
		/// <summary>
		/// Each dependency's TrackingUniqueID is the task at its other end, which is also its key
		/// in the dependency dictionaries. That end resolves to its project UniqueID, to -1 if it
		/// is an added task, or otherwise the dependency is removed.
		/// </summary>
		private void CleanEditableTaskTrackedDependenciesForImport(Dictionary<string, int> projectUniqueIDs, IEditablePrjTask editableTask)
		{
			if (!_settings.ChangedTaskImportOptions.AcceptChangedDependencies)
				return;
			
			// The dependencies are copied into a list first, so removing from the task's
			// dictionaries inside the loop does not break enumeration.
			List<ITrackedPrjDependency> trackedDependencyList = new List<ITrackedPrjDependency>();
			trackedDependencyList.AddRange(editableTask.AddedPredecessors.Values);
			trackedDependencyList.AddRange(editableTask.AddedSuccessors.Values);
			trackedDependencyList.AddRange(editableTask.DeletedPredecessors.Values);
			trackedDependencyList.AddRange(editableTask.DeletedSuccessors.Values);
			trackedDependencyList.AddRange(editableTask.ChangedPredecessors.Values);
			trackedDependencyList.AddRange(editableTask.ChangedSuccessors.Values);
			
			foreach (ITrackedPrjDependency trackedDependency in trackedDependencyList)
			{
				int projectTaskUID;
				if (projectUniqueIDs.TryGetValue(trackedDependency.TrackingUniqueID, out projectTaskUID))
				{
					trackedDependency.UpdateUniqueIDs(projectTaskUID, trackedDependency.TrackingUniqueID);
					continue;
				}
				
				if (AddedTasks.ContainsKey(trackedDependency.TrackingUniqueID))
				{
					trackedDependency.UpdateUniqueIDs(-1, trackedDependency.TrackingUniqueID);
					continue;
				}
				
				// The dependency is removed from the one dictionary that matches its change type
				// and direction.
				switch (trackedDependency.ChangeType)
				{
					case TrackedChangeType.Changed:
						if (trackedDependency.Direction == MSPDependencyDirection.Predecessor)
							editableTask.ChangedPredecessors.Remove(trackedDependency.TrackingUniqueID);
						else
							editableTask.ChangedSuccessors.Remove(trackedDependency.TrackingUniqueID);
						break;
					case TrackedChangeType.Added:
						if (trackedDependency.Direction == MSPDependencyDirection.Predecessor)
							editableTask.AddedPredecessors.Remove(trackedDependency.TrackingUniqueID);
						else
							editableTask.AddedSuccessors.Remove(trackedDependency.TrackingUniqueID);
						break;
					case TrackedChangeType.Deleted:
						if (trackedDependency.Direction == MSPDependencyDirection.Predecessor)
							editableTask.DeletedPredecessors.Remove(trackedDependency.TrackingUniqueID);
						else
							editableTask.DeletedSuccessors.Remove(trackedDependency.TrackingUniqueID);
						break;
				}
			}
		}
		
		/// <summary>
		/// Deleted tasks not found in the project are already gone and are dropped. Others are
		/// given their project UniqueID.
		/// </summary>
		private void CleanDeletedTasksForImport(Dictionary<string, int> trackingUIDsInProject)
		{
			if (!_settings.AcceptDeletedTasks)
				return;
			
			List<string> deletedTaskTUIDsRemoved = new List<string>();
			foreach (KeyValuePair<string, DeletedPrjTask> kvp in DeletedTasks)
			{
				int prjUniqueID;
				if (!trackingUIDsInProject.TryGetValue(kvp.Key, out prjUniqueID))
				{
					deletedTaskTUIDsRemoved.Add(kvp.Key);
					continue;
				}
				
				kvp.Value.UpdateUniqueIDs(prjUniqueID, kvp.Key);
			}
			
			deletedTaskTUIDsRemoved.ForEach(k =>
			                                DeletedTasks.Remove(k));
		}
		
		/// <summary>
		/// Does nothing unless the deletion was accepted. Then it removes every tracked dependency
		/// keyed by the deleted task's tracking UID. For added tasks only their added predecessors
		/// and successors are checked; for changed tasks all six collections are.
		/// </summary>
		public void RemoveDeletedTaskFromTrackedDependencies(DeletedPrjTask deletedTask)
		{
			if (!deletedTask.Accepted)
				return;
			
			string deletedTaskTUID = deletedTask.TrackingUniqueID;
			
			//	Remove Dependencies Associated with the task being deleted
			foreach (AddedPrjTask addedTask in AddedTasks.Values)
			{
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, addedTask.AddedPredecessors);
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, addedTask.AddedSuccessors);
			}
			
			foreach (ChangedPrjTask changedTask in ChangedTasks.Values)
			{
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.DeletedPredecessors);
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.AddedPredecessors);
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.ChangedPredecessors);
				
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.DeletedSuccessors);
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.AddedSuccessors);
				CheckTrackedDependenciesForDeletedTask(deletedTaskTUID, changedTask.ChangedSuccessors);
			}
		}
		
		private void CheckTrackedDependenciesForDeletedTask<T>(string deletedTaskTUID, Dictionary<string, T> trackedDepsCollection)
		where T : ITrackedPrjDependency
		{
			// A missing key leaves the collection unchanged.
			if (trackedDepsCollection.ContainsKey(deletedTaskTUID))
				trackedDepsCollection.Remove(deletedTaskTUID);
		}
		
		
		/// <summary>
		/// Copies via a Json.NET round trip, which by default writes only public members, so the
		/// private _prj and _settings are not carried over. Run CleanChangesForImport on the copy
		/// before using the helpers that need them.
		/// </summary>
		public object Clone()
		{	return JsonConvert.DeserializeObject<ImportableChanges>(JsonConvert.SerializeObject(this)); }
	}
}
