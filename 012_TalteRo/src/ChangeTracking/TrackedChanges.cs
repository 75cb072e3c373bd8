/*
 * Holds a project's tracked edits (added, deleted and changed tasks in string-keyed dictionaries,
 * plus baseline and interim plan snapshots) as a bindable, JSON-serializable base class.
 * DeSerialize builds an instance from JSON, then links each child change (field values,
 * dependencies, assignments) to its owning task, records contingencies that point at added items,
 * and gives cut-paste pairs a shared number. GetListOfAcceptableChanges flattens everything into
 * one ordered list, which RenumberTrackedChanges numbers from 1 upward. RemoveChange deletes one
 * entry and picks its key property by the instance's runtime type. SetDictionaryKeysToTrackingUIDs
 * lets derived types rekey the task and dependency dictionaries by TrackingUniqueID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.JsonConversion;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using Newtonsoft.Json;

using OfficeOpenXml.Attributes;

using Prism.Mvvm;

namespace TalteRo.ChangeTracking
{
    /// <summary>
    /// Derives from Prism's BindableBase, so each property setter goes through SetProperty.
    /// SetProperty raises PropertyChanged only when the new value differs from the stored one under
    /// the default equality comparer. Assigning a new dictionary or list instance therefore
    /// notifies, while adding to or removing from the existing instance does not.
    /// </summary>
    public abstract class TrackedChanges: BindableBase
    {
        /// <summary>
        /// Gets a value indicating whether this <see cref="TrackedChanges"/> has tracked changes.
        /// </summary>
        /// <value><c>true</c> if has tracked changes; otherwise, <c>false</c>.</value>
        [JsonIgnore]
        public bool HasTrackedChanges => GetHasTrackedChanges();

        /// <summary>
        /// The task dictionaries start empty, so a new instance can be counted and enumerated
        /// without null checks. Keys are whatever the filling code or JSON converter supplied,
        /// until SetDictionaryKeysToTrackingUIDs replaces them with each value's TrackingUniqueID.
        /// </summary>
        private Dictionary<string?, ChangedPrjTask?> _changedTasks = new Dictionary<string?, ChangedPrjTask?>();

        private string? _changedProjectName;

        /// <summary>
        /// Gets or sets the name of the changed project.
        /// </summary>
        /// <value>The name of the changed project.</value>
        public string? ChangedProjectName
        {
            get => _changedProjectName;
            set => SetProperty(ref _changedProjectName, value);
        }

        private string? _changeAuthor;

        /// <summary>
        /// Gets or sets the user name of the publisher.
        /// </summary>
        /// <value>The change author.</value>
        public string? ChangeAuthor
        {
            get => _changeAuthor;
            set => SetProperty(ref _changeAuthor, value);
        }

        /// <summary>
        /// Stays at default(DateTime) until it is set.
        /// </summary>
        private DateTime _publishTime;

        /// <summary>
        /// Gets or sets the publish time.
        /// </summary>
        /// <value>The publish time.</value>
        public DateTime PublishTime
        {
            get => _publishTime;
            set => SetProperty(ref _publishTime, value);
        }

        /// <summary>
        /// Gets or sets the changed tasks.
        /// </summary>
        /// <value>The changed tasks.</value>
        [JsonConverter(typeof(ChangedTaskDictionaryConverter))]
        public Dictionary<string?, ChangedPrjTask?>? ChangedTasks
        {
            get => _changedTasks;
            // Replacing a task dictionary does not rewire Parent or Contingencies on its entries;
            // DeSerialize or SetParents does that from the dictionary contents.
            set => SetProperty(ref _changedTasks, value);
        }

        private Dictionary<string?, AddedPrjTask?>? _addedTasks = new Dictionary<string?, AddedPrjTask?>();

        /// <summary>
        /// Gets or sets the added tasks.
        /// </summary>
        /// <value>The added tasks.</value>
        [JsonConverter(typeof(AddedTaskDictionaryConverter))]
        public Dictionary<string?, AddedPrjTask?>? AddedTasks
        {
            get => _addedTasks;
            set => SetProperty(ref _addedTasks, value);
        }

        private Dictionary<string?, DeletedPrjTask?>? _deletedTasks = new Dictionary<string?, DeletedPrjTask?>();

        /// <summary>
        /// Gets or sets the deleted tasks.
        /// </summary>
        /// <value>The deleted tasks.</value>
        [JsonConverter(typeof(DeletedTaskDictionaryConverter))]
        public Dictionary<string?, DeletedPrjTask?>? DeletedTasks
        {
            get => _deletedTasks;
            set => SetProperty(ref _deletedTasks, value);
        }

        /// <summary>
        /// Gets or sets the set baseline plans.
        /// </summary>
        /// <value>The set baseline plans.</value>
        public List<TrackedSetBaselinePlan> SetBaselinePlans
        {
            get => _setBaselinePlans;
            set => SetProperty(ref _setBaselinePlans, value);
        }


        /// <summary>
        /// Gets or sets the set interim plans.
        /// </summary>
        /// <value>The set interim plans.</value>
        public List<TrackedSetInterimPlan> SetInterimPlans
        {
            get => _setInterimPlans;
            set => SetProperty(ref _setInterimPlans, value);
        }

        /// <summary>
        /// The three plan lists also start empty. Together they form TrackedSnapshots and the tail
        /// of GetListOfAcceptableChanges.
        /// </summary>
        private List<TrackedSetBaselinePlan?>? _setBaselinePlans = new List<TrackedSetBaselinePlan?>();

        private List<TrackedSetInterimPlan?>? _setInterimPlans = new List<TrackedSetInterimPlan?>();

        private List<TrackedClearedInterimPlan>? _clearedInterimPlans = new List<TrackedClearedInterimPlan>();

        /// <summary>
        /// Gets or sets the cleared interim plans.
        /// </summary>
        /// <value>The cleared interim plans.</value>
        public List<TrackedClearedInterimPlan> ClearedInterimPlans
        {
            get => _clearedInterimPlans;
            // Only derived types can replace the list, but outside callers can still add to or
            // clear the returned instance.
            protected set => SetProperty(ref _clearedInterimPlans, value);
        }

        /// <summary>
        /// Gets the tracked snapshots.
        /// </summary>
        /// <value>The tracked snapshots.</value>
        [JsonIgnore]
        [EpplusIgnore]
        public List<ITrackedSnapshot> TrackedSnapshots => GetAllTrackedSnapshots();


        /// <summary>
        /// Gets all tracked snapshots.
        /// </summary>
        /// <returns>List&lt;ITrackedSnapshot&gt;.</returns>
        private List<ITrackedSnapshot> GetAllTrackedSnapshots()
        {
            // Builds a new list on every read of TrackedSnapshots, in the order baseline, interim,
            // cleared interim. Adding to the result leaves the stored plan lists unchanged.
            List<ITrackedSnapshot> snapShots = new List<ITrackedSnapshot>();
            snapShots.AddRange(SetBaselinePlans);
            snapShots.AddRange(SetInterimPlans);
            snapShots.AddRange(ClearedInterimPlans);

            return snapShots;
        }

        /// <summary>
        /// Sets the parents and contingencies.
        /// </summary>
        private void SetParentsAndContingencies()
        {
            // Deleted tasks are left out; only added and changed tasks are walked for child
            // changes. Each call appends to Contingencies lists. It is private and runs from
            // DeSerialize on a newly built object.
            List<IEditablePrjTask> tasks = new List<IEditablePrjTask>();

            tasks.AddRange(AddedTasks.Values);
            tasks.AddRange(ChangedTasks.Values);

            foreach (IEditablePrjTask task in tasks)
            {
                // Per task, the steps are: the pasted-task link, then field values, the six
                // dependency dictionaries, and the three assignment dictionaries. Each step reads
                // only the task itself and AddedTasks.
                SetContingenciesOnAddedTasks(task);
                SetParentAndContingenciesToChangedFields(task.ChangedFieldValues.Values, task);
                SetParentAndContingenciesOnDependencies(task.AddedPredecessors.Values, task);
                SetParentAndContingenciesOnDependencies(task.AddedSuccessors.Values, task);
                SetParentAndContingenciesOnDependencies(task.DeletedPredecessors.Values, task);
                SetParentAndContingenciesOnDependencies(task.DeletedSuccessors.Values, task);
                SetParentAndContingenciesOnDependencies(task.ChangedPredecessors.Values, task);
                SetParentAndContingenciesOnDependencies(task.ChangedSuccessors.Values, task);
                SetParentsAndContingenciesToAssignments(task.AddedAssignments.Values, task);
                SetParentsAndContingenciesToAssignments(task.DeletedAssignments.Values, task);
                SetParentsAndContingenciesToAssignments(task.ChangedAssignments.Values, task);
            }
        }

        /// <summary>
        /// Sets the contingencies on added tasks.
        /// </summary>
        /// <param name="parent">The parent.</param>
        private void SetContingenciesOnAddedTasks(IEditablePrjTask? parent)
        {
            // Only an added task created by a paste gains a contingency here: the added task
            // stored under its PastedTrackingUniqueID. If AddedTasks has no such key, nothing is
            // added.
            if (parent.ChangeType == TrackedChangeType.Added)
            {
                // The cast relies on a ChangeType of Added going with the AddedPrjTask type.
                AddedPrjTask? added = parent as AddedPrjTask;

                if (added.AddedFromPaste)
                {
                    if (AddedTasks.TryGetValue(added.PastedTrackingUniqueID, out AddedPrjTask? pastedTask))
                    {
                        added.Contingencies.Add(pastedTask);
                    }
                }
            }
        }

        /// <summary>
        /// Sets the parent and contingencies to changed fields.
        /// </summary>
        /// <param name="changedFields">The changed fields.</param>
        /// <param name="parent">The parent.</param>
        private void SetParentAndContingenciesToChangedFields(IEnumerable<ChangedFieldValue<IEditablePrjTask?>?> changedFields, IEditablePrjTask? parent)
        {
            // Each field value gets the task as Parent. When the task itself is added, the task
            // also becomes a contingency; for example, a field change on added task T ends with
            // Contingencies containing T.
            foreach (ChangedFieldValue<IEditablePrjTask?>? child in changedFields)
            {
                child.Parent = parent;

                if (parent.ChangeType == TrackedChangeType.Added)
                {
                    child.Contingencies.Add(parent as IAcceptableAddedItem);
                }
            }
        }

        /// <summary>
        /// Sets the parents and contingencies to assignments.
        /// </summary>
        /// <param name="trackedAssignments">The tracked assignments.</param>
        /// <param name="parent">The parent.</param>
        private void SetParentsAndContingenciesToAssignments(IEnumerable<ITrackedPrjAssignment?>? trackedAssignments, IEditablePrjTask? parent)
        {
            // Every assignment gets the task as Parent, and the task as a contingency when the
            // task is added. Deleted assignments stop there; the others also wire their own field
            // values.
            foreach (ITrackedPrjAssignment? trackedAssignment in trackedAssignments)
            {
                bool parentIsAdded = false;
                trackedAssignment.Parent = parent;

                if (parent.ChangeType == TrackedChangeType.Added)
                {
                    (trackedAssignment as IAcceptableChildTrackedChange<IEditablePrjTask>).Contingencies.Add(parent as IAcceptableAddedItem);
                    parentIsAdded = true;
                }

                if (trackedAssignment.ChangeType != TrackedChangeType.Deleted)
                {
                    // The cast relies on every non-deleted tracked assignment implementing
                    // IEditablePrjAssignment.
                    IEditablePrjAssignment? editableAssignment = trackedAssignment as IEditablePrjAssignment;

                    foreach (ChangedFieldValue<IEditablePrjAssignment?>? child in editableAssignment.ChangedFieldValues.Values)
                    {
                        child.Parent = editableAssignment;

                        if (parentIsAdded)
                        {
                            child.Contingencies.Add(parent as IAcceptableAddedItem);
                        }

                        // A field value can collect two contingencies. A field change on an added
                        // assignment under an added task gets the task and the assignment; under a
                        // changed task it gets only the assignment.
                        if (trackedAssignment.ChangeType == TrackedChangeType.Added)
                        {
                            child.Contingencies.Add(trackedAssignment as IAcceptableAddedItem);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the parent and contingencies on dependencies.
        /// </summary>
        /// <param name="trackedDeps">The tracked deps.</param>
        /// <param name="parent">The parent.</param>
        private void SetParentAndContingenciesOnDependencies(IEnumerable<ITrackedPrjDependency>? trackedDeps, IEditablePrjTask parent)
        {
            // Each dependency gets the task as Parent and can gain two contingencies: the parent
            // task when that task is added, and the added task stored in AddedTasks under the
            // dependency's own TrackingUniqueID. The lookup only hits when AddedTasks is keyed by
            // tracking IDs.
            foreach (ITrackedPrjDependency? dep in trackedDeps)
            {
                dep.Parent = parent;

                if (parent.ChangeType == TrackedChangeType.Added)
                {
                    dep.Contingencies.Add(parent as IAcceptableAddedItem);
                }

                if (AddedTasks.TryGetValue(dep.TrackingUniqueID, out AddedPrjTask? deppedTask))
                {
                    dep.Contingencies.Add(deppedTask);
                }
            }
        }

        /// <summary>
        /// Sets the parents.
        /// </summary>
        public void SetParents()
        {
            // Sets only Parent links, never contingencies, so repeated calls give the same result.
            // Field values of added and changed assignments get their assignment as parent through
            // SetParentForTrackedAssignments.
            List<IEditablePrjTask> editableTasks = new List<IEditablePrjTask>();
            editableTasks.AddRange(AddedTasks.Values);
            editableTasks.AddRange(ChangedTasks.Values);

            foreach (IEditablePrjTask editableTask in editableTasks)
            {
                List<IChildTrackedChange<IEditablePrjTask>?> editableChildren = new List<IChildTrackedChange<IEditablePrjTask>?>();
                editableChildren.AddRange(editableTask.ChangedFieldValues.Values);
                editableChildren.AddRange(editableTask.AddedPredecessors.Values);
                editableChildren.AddRange(editableTask.AddedSuccessors.Values);
                editableChildren.AddRange(editableTask.AddedAssignments.Values);
                SetParentForTrackedAssignments(editableTask.AddedAssignments.Values);
                editableChildren.AddRange(editableTask.DeletedPredecessors.Values);
                editableChildren.AddRange(editableTask.DeletedSuccessors.Values);
                editableChildren.AddRange(editableTask.DeletedAssignments.Values);
                editableChildren.AddRange(editableTask.ChangedPredecessors.Values);
                editableChildren.AddRange(editableTask.ChangedSuccessors.Values);
                SetParentForTrackedAssignments(editableTask.ChangedAssignments.Values);

                // Parents are assigned in one pass over the combined list after it is built.
                foreach (IChildTrackedChange<IEditablePrjTask> editableChild in editableChildren)
                {
                    editableChild.Parent = editableTask;
                }
            }
        }

        /// <summary>
        /// This method set the parents for tracked assignments.
        /// </summary>
        /// <param name="editableACollection">The collection of editable assignments.</param>
        private static void SetParentForTrackedAssignments(IEnumerable<IEditablePrjAssignment> editableACollection)
        {
            foreach(IEditablePrjAssignment editable in editableACollection)
            {
                // Assignments with no field values are skipped.
                if (editable.ChangedFieldValues.Count != 0)
                {
                    foreach(ChangedFieldValue<IEditablePrjAssignment> child in editable.ChangedFieldValues.Values)
                    {
                        child.Parent = editable;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the has tracked changes.
        /// </summary>
        /// <returns>True if there are tracked changes; otherwise, false.</returns>
        protected virtual bool GetHasTrackedChanges()
        {
            // Virtual so derived types can take further state into account. Here it returns true
            // as soon as any of the six task or plan collections holds an item, and false for a
            // new instance. HasTrackedChanges recomputes this on every read and is not serialized.
            if (ChangedTasks.Count > 0 ||
                AddedTasks.Count > 0 ||
                DeletedTasks.Count > 0 ||
                SetBaselinePlans.Count > 0 ||
                SetInterimPlans.Count > 0 ||
                ClearedInterimPlans.Count > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the list of acceptable changes.
        /// </summary>
        /// <returns>List&lt;IAcceptableTrackedChange&gt;.</returns>
        public List<IAcceptableTrackedChange> GetListOfAcceptableChanges()
        {
            // The list order is: deleted tasks, added tasks, each added task's children, each
            // changed task's children, then the plan snapshots. RenumberTrackedChanges keeps this
            // order when every ChangeNumber is zero, and uses it to break ties because LINQ
            // OrderBy is stable.
            List<IAcceptableTrackedChange> acceptableChanges = new List<IAcceptableTrackedChange>();

            acceptableChanges.AddRange(DeletedTasks.Values);
            acceptableChanges.AddRange(AddedTasks.Values);

            // From added tasks, only field values, added links, added assignments and those
            // assignments' field values are gathered.
            foreach (AddedPrjTask? added in AddedTasks.Values)
            {
                acceptableChanges.AddRange(added.ChangedFieldValues.Values);
                acceptableChanges.AddRange(added.AddedPredecessors.Values);
                acceptableChanges.AddRange(added.AddedSuccessors.Values);
                acceptableChanges.AddRange(added.AddedAssignments.Values);

                foreach (AddedPrjAssignment? addedAssign in added.AddedAssignments.Values)
                {
                    acceptableChanges.AddRange(addedAssign.ChangedFieldValues.Values);
                }
            }

            // Changed tasks and changed assignments are not added themselves; only their
            // dependency changes, assignment additions and deletions, and field values are.
            foreach (ChangedPrjTask? changed in ChangedTasks.Values)
            {
                acceptableChanges.AddRange(changed.ChangedFieldValues.Values);

                acceptableChanges.AddRange(changed.DeletedPredecessors.Values);
                acceptableChanges.AddRange(changed.AddedPredecessors.Values);
                acceptableChanges.AddRange(changed.ChangedPredecessors.Values);

                acceptableChanges.AddRange(changed.DeletedSuccessors.Values);
                acceptableChanges.AddRange(changed.AddedSuccessors.Values);
                acceptableChanges.AddRange(changed.ChangedSuccessors.Values);

                acceptableChanges.AddRange(changed.DeletedAssignments.Values);
                acceptableChanges.AddRange(changed.AddedAssignments.Values);

                foreach (AddedPrjAssignment? addedAssign in changed.AddedAssignments.Values)
                {
                    acceptableChanges.AddRange(addedAssign.ChangedFieldValues.Values);
                }

                foreach (ChangedPrjAssignment? changedAssign in changed.ChangedAssignments.Values)
                {
                    acceptableChanges.AddRange(changedAssign.ChangedFieldValues.Values);
                }
            }

            acceptableChanges.AddRange(SetBaselinePlans);
            acceptableChanges.AddRange(SetInterimPlans);
            acceptableChanges.AddRange(ClearedInterimPlans);

            return acceptableChanges;
        }

        /// <summary>
        /// Removes the change.
        /// </summary>
        /// <param name="change">The change.</param>
        public void RemoveChange(IAcceptableTrackedChange? change)
        {
            // The key property is chosen by exact runtime type. Only an instance whose type is
            // exactly RecordedChanges uses NativeUniqueID; every other type, including any
            // subclass of RecordedChanges, uses TrackingUniqueID. The value is read by reflection
            // and turned into the dictionary key with ToString.
            string trackingPropName;
            if (GetType() == typeof(RecordedChanges))
            {
                trackingPropName = nameof(TrackedPrjTask.NativeUniqueID);
            }
            else
            {
                trackingPropName = nameof(TrackedPrjTask.TrackingUniqueID);
            }

            if (change is DeletedPrjTask deleted)
            {
                // For example, in a RecordedChanges instance, a deleted task whose NativeUniqueID
                // is 42 is removed under the key "42".
                DeletedTasks.Remove(deleted.GetType().GetProperty(trackingPropName).GetValue(deleted).ToString());
            }
            else if (change is AddedPrjTask added)
            {
                string trackingUID = added.GetType().GetProperty(trackingPropName).GetValue(added).ToString();
                AddedTasks.Remove(trackingUID);

                // After an added task is removed, added predecessor and successor entries that
                // point at it are dropped from the remaining added and changed tasks. This scan
                // matches on TrackingUniqueID whichever key property was used above.
                foreach (AddedPrjTask addedT in AddedTasks.Values)
                {
                    RemoveDependencyReferences(addedT.AddedPredecessors, added.TrackingUniqueID);
                    RemoveDependencyReferences(addedT.AddedSuccessors, added.TrackingUniqueID);
                }

                foreach (ChangedPrjTask changedT in ChangedTasks.Values)
                {
                    RemoveDependencyReferences(changedT.AddedPredecessors, added.TrackingUniqueID);
                    RemoveDependencyReferences(changedT.AddedSuccessors, added.TrackingUniqueID);
                }
            }
            else if (change is ChangedPrjTask changed)
            {
                ChangedTasks.Remove(changed.GetType().GetProperty(trackingPropName).GetValue(changed).ToString());
            }
            else if (change is IChildTrackedChange<IEditablePrjTask> child)
            {
                // Child changes are removed from their Parent's dictionaries, so Parent must
                // already have been set by SetParents or by DeSerialize.
                IEditablePrjTask parent = child.Parent;

                if (child is AddedPrjDependency addLink)
                {
                    string? trackingUID = addLink.GetType().GetProperty(trackingPropName).GetValue(addLink).ToString();

                    // Direction picks the dictionary: a predecessor link is removed from
                    // AddedPredecessors, and any other direction from AddedSuccessors.
                    if (addLink.Direction == MSProjectUtilities.MSPDependencyDirection.Predecessor)
                    {
                        parent.AddedPredecessors.Remove(trackingUID);
                    }
                    else
                    {
                        parent.AddedSuccessors.Remove(trackingUID);
                    }
                }
                else if (child is ChangedFieldValue<IEditablePrjTask> changedFld)
                {
                    // Field values are keyed by RecordedField, not by a tracking ID.
                    parent.ChangedFieldValues.Remove(changedFld.RecordedField);
                }
                else if (parent is ChangedPrjTask tskParent)
                {
                    // Deleted and changed links are looked up only when the parent is a
                    // ChangedPrjTask; with any other parent this branch removes nothing.
                    if (child is DeletedPrjDependency delLink)
                    {
                        object uid = delLink.GetType().GetProperty(trackingPropName).GetValue(delLink);

                        if (delLink.Direction == MSProjectUtilities.MSPDependencyDirection.Predecessor)
                        {
                            tskParent.DeletedPredecessors.Remove(uid.ToString());
                        }
                        else
                        {
                            tskParent.DeletedSuccessors.Remove(uid.ToString());
                        }
                    }
                    else if (child is ChangedPrjDependency changLink)
                    {
                        string changUID = changLink.GetType().GetProperty(trackingPropName).GetValue(changLink).ToString();
                        if (changLink.Direction == MSProjectUtilities.MSPDependencyDirection.Predecessor)
                        {
                            tskParent.ChangedPredecessors.Remove(changUID);
                        }
                        else
                        {
                            tskParent.ChangedSuccessors.Remove(changUID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes any references to a given tracking UID on <see cref="ITrackedPrjDependency" /> (predecessors or successors of <see cref="AddedPrjTask" /> or <see cref="ChangedPrjTask" />)
        /// </summary>
        /// <typeparam name="T2">The type of the dependency</typeparam>
        /// <param name="col">The otherTask's added predecessors or successors</param>
        /// <param name="trackingUID">The deleted or removed item's tracking UID</param>
        private void RemoveDependencyReferences<T2>(IDictionary<string, T2> col, string? trackingUID) where T2: ITrackedPrjDependency
        {
            // Keys are gathered first and removed after the loop, so the dictionary is not
            // modified while it is being enumerated. Several entries can match: links keyed "a"
            // and "b" that both carry TrackingUniqueID "7" are both removed.
            List<string> uidsToRemove = new List<string>();

            foreach (KeyValuePair<string, T2> kvp in col)
            {
                if (kvp.Value.TrackingUniqueID == trackingUID)
                {
                    uidsToRemove.Add(kvp.Key);
                }
            }

            uidsToRemove.ForEach(x => col.Remove(x));
        }

        /// <summary>
        /// Clears the changes.
        /// </summary>
        public virtual void ClearChanges()
        {
            // Clears the existing collections in place rather than replacing them, so no
            // PropertyChanged is raised for them, and anyone holding the same instances sees them
            // empty. Virtual so derived types can clear further state.
            AddedTasks.Clear();
            DeletedTasks.Clear();
            ChangedTasks.Clear();
            SetBaselinePlans.Clear();
            SetInterimPlans.Clear();
            ClearedInterimPlans.Clear();
        }

        /// <summary>
        /// Sets the dictionary keys to tracking uids.
        /// </summary>
        protected void SetDictionaryKeysToTrackingUIDs()
        {
            // Rebuilds each dictionary keyed by its value's TrackingUniqueID and assigns it
            // through the property setter, which raises PropertyChanged. ToDictionary throws if
            // two values share a TrackingUniqueID or if one is null; for example, entries "A" and
            // "B" that both carry ID 5 fail. Field-value and assignment dictionaries keep their
            // existing keys.
            DeletedTasks = DeletedTasks.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
            AddedTasks = AddedTasks.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);

            // nested dependencies
            foreach (AddedPrjTask item in AddedTasks.Values)
            {
                // Added tasks have only their added predecessor and successor dictionaries
                // rebuilt; the new dictionaries replace the old ones on the task objects.
                item.AddedPredecessors = item.AddedPredecessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
                item.AddedSuccessors = item.AddedSuccessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
            }

            ChangedTasks = ChangedTasks.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);

            // nested dependencies
            foreach (ChangedPrjTask item in ChangedTasks.Values)
            {
                // Changed tasks have all six dependency dictionaries rebuilt the same way.
                item.AddedPredecessors = item.AddedPredecessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
                item.AddedSuccessors = item.AddedSuccessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
                item.DeletedPredecessors = item.DeletedPredecessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
                item.DeletedSuccessors = item.DeletedSuccessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);

                item.ChangedPredecessors = item.ChangedPredecessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
                item.ChangedSuccessors = item.ChangedSuccessors.ToDictionary(x => x.Value.TrackingUniqueID, x => x.Value);
            }
        }

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        protected TrackedChanges()
        {
        }

        /// <summary>
        /// Deserializes the specified json.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="json">The json.</param>
        public static T? DeSerialize<T>(string? json) where T: TrackedChanges
        {
            // Returns default (null) when Newtonsoft raises JsonSerializationException. Other
            // exceptions, such as JsonReaderException for malformed text, reach the caller.
            T? retObj = default;

            try
            {
                retObj = JsonConvert.DeserializeObject<T>(json);
            }
            catch (JsonSerializationException)
            {
                return retObj;
            }

            // Parents and contingencies are wired before renumbering, and both rely on the
            // dictionaries the JSON converters filled. Neither step runs when deserialization
            // failed.
            retObj.SetParentsAndContingencies();
            retObj.RenumberCutPasteTasks();

            return retObj;
        }

        /// <summary>
        /// Renumbers the cut paste tasks.
        /// </summary>
        private void RenumberCutPasteTasks()
        {
            // Pairs each pasted added task with the deleted task stored under its
            // PastedTrackingUniqueID. After the two assignments both carry the deleted task's
            // number; for example, added 9 and deleted 4 both end as 4. A pasted task with no
            // matching deleted task keeps its own number.
            foreach (AddedPrjTask? added in AddedTasks.Values)
            {
                if (added.AddedFromPaste)
                {
                    if (DeletedTasks.TryGetValue(added.PastedTrackingUniqueID, out DeletedPrjTask? deleted))
                    {
                        added.ChangeNumber = deleted.ChangeNumber;
                        deleted.ChangeNumber = added.ChangeNumber;
                    }
                }
            }
        }

        /// <summary>
        /// Renumbers the tracked changes.
        /// </summary>
        public void RenumberTrackedChanges()
        {
            // Cut-paste pairs first get a shared number, so the sort below places them among the
            // same ChangeNumber group.
            RenumberCutPasteTasks();
            List<IAcceptableTrackedChange> orderedChanges = GetListOfAcceptableChanges();
            int count = 1;

            // If every number is zero, as in a freshly built set, the order from
            // GetListOfAcceptableChanges is used as is; otherwise the list is stably sorted by
            // current number. For example, numbers 5, 0, 3 are sorted to 0, 3, 5 and rewritten as
            // 1, 2, 3. An empty list passes the All check and nothing is numbered.
            if (!orderedChanges.All(x => x.ChangeNumber == 0))
            {
                orderedChanges = orderedChanges.OrderBy(x => x.ChangeNumber).ToList();
            }


            // Numbers are rewritten consecutively from 1 with no gaps, so a cut-paste pair that
            // shared a number ends with two neighbouring numbers. Items not in the list, such as
            // changed tasks themselves, keep their numbers.
            foreach (IAcceptableTrackedChange? change in orderedChanges)
            {
                change.ChangeNumber = count;
                count++;
            }
        }
    }
}
