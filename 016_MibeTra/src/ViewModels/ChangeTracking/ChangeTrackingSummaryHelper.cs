/*
 * Turns a TrackedChanges object into rows for a hierarchical data grid. SetTrackedChangesHierarchy
 * builds a tree under one root row, with a group row for each non-empty category: deleted, added
 * and changed tasks, and baseline and interim plan snapshots. It then flattens the tree into the
 * caller's list. Every row is made by CreateHierarchicalItem, which links the child to its parent
 * and copies the change number. GetSavedFieldName looks up field display names through the open
 * project and caches them in dictionaries shared across calls. It also writes a verbose change
 * message onto each changed field.
 */
using MibeTra.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking;
using MSProjectUtilities;
using MSProjectUtilities.Utilities;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.TextServices;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using TalteRo.ChangeTracking.Tasks;

namespace MibeTra.ViewModels.ChangeTracking
{
    /// <summary>
    /// This stores functions that help build the change tracking summaries
    /// </summary>
    internal static partial class ChangeTrackingSummaryHelper
    {
        //------------------------------------------
        #region Helper Functions
        //------------------------------------------

        /// <summary>
        /// This function sets the TrackedChanges collection with the hierarchical item properties
        /// </summary>
        /// <param name="changes">The tracked changes that represent the project's changes since the last planwork save</param>
        /// <param name="trackedChangeHieracrchicalItems">The collection that receives the hierarchical items of the changes</param>
        /// <param name="mspHelper">The <see cref="MSPHelper"/> object containing important 
        /// interactions with the open project</param>
        /// <param name="pk">the progress indicator bar</param>
        internal static void SetTrackedChangesHierarchy(
            TrackedChanges changes,
            IList<TrackedChangeHierarchicalItem> trackedChangeHieracrchicalItems,
            IMSPHelper mspHelper,
            IProgressKeeper pk)
        {
            // The bar is sized by task count only: 2 changed, 1 added and 3 deleted tasks give Max
            // = 6. Snapshot entries do not add to it.
            pk.Value = 0;
            pk.Max = changes.ChangedTasks.Count + changes.AddedTasks.Count + changes.DeletedTasks.Count;
            pk.SetMessage("Rendering Changes...");
            // We need a container to place everything in for the datagrid.
            var HierarchicalChanges = new TrackedChangeHierarchicalItem (){ Name = "Tracked Changes",ChangeDescription = string.Empty,MustHaveChildren = true };

            TrackedChangeHierarchicalItem hItem;

            // A category gets its header row only when it has entries, so empty categories leave
            // no blank groups in the grid.
            if (changes.DeletedTasks.Count > 0)
            {
                hItem = CreateHierarchicalItem(HierarchicalChanges, $"Deleted Tasks", true);
                foreach (DeletedPrjTask task in changes.DeletedTasks.Values)
                {
                    // Deleted tasks become leaf rows named by their tracking unique ID, and each
                    // one advances the progress bar once.
                    CreateHierarchicalItem(hItem, task.TrackingUniqueID, false, task.ChangeMessage, task);
                    pk.IncrementProgressValue();
                }
            }

            // These name caches are shared by the added-task and changed-task passes, so a field
            // name resolved for an added task is reused for a changed task with the same field.
            var savedTaskFieldNames = new Dictionary<int, string>();
            var savedAssignmentFieldNames = new Dictionary<int, string>();
            if(changes.AddedTasks.Count > 0)
            {
                hItem = CreateHierarchicalItem(HierarchicalChanges, $"Added Tasks", true);
                AddEditableTaskHierarchicalItems<AddedPrjTask>(changes.AddedTasks.Values, mspHelper, pk, hItem, savedTaskFieldNames, savedAssignmentFieldNames);
            }

            if(changes.ChangedTasks.Count > 0)
            {
                hItem = CreateHierarchicalItem(HierarchicalChanges, $"Changed Tasks", true);
                AddEditableTaskHierarchicalItems<ChangedPrjTask>(changes.ChangedTasks.Values, mspHelper, pk, hItem, savedTaskFieldNames, savedAssignmentFieldNames);
            }

            // The baseline and interim plan collections are added last, each under its own group
            // row when non-empty.
            AddHierarchicalItemsFromCollection(changes.SetBaselinePlans, HierarchicalChanges, "Set Baseline Plans", mspHelper);
            AddHierarchicalItemsFromCollection(changes.SetInterimPlans, HierarchicalChanges, "Set Interim Plans", mspHelper);
            AddHierarchicalItemsFromCollection(changes.ClearedInterimPlans, HierarchicalChanges, "Cleared Interim Plans", mspHelper);


            // At this point, HierarchicalChanges is a tree that contains
            // rows for every single change inside the changes object.
            List<ISSIHierarchicalItem> hierarchicalItemsList = new List<ISSIHierarchicalItem>();

            // GetAllChildren fills the list through the ref argument. Every row made in this class
            // is a TrackedChangeHierarchicalItem, so the cast keeps each one.
            BRASATECHierarchicalItemHlper.GetAllChildren(HierarchicalChanges, ref hierarchicalItemsList);
            hierarchicalItemsList.ForEach(x =>
            {
                trackedChangeHieracrchicalItems.Add(x as TrackedChangeHierarchicalItem);
            });
        }


        /// <summary>
        /// Adds a "Changed Assignments" group under a task row, with one row per assignment named
        /// by its resource. The changed fields of each assignment go in rows beneath it.
        /// </summary>
        private static void AddChangedAssignmentsHierarchicalItems(
            IMSPHelper mspHelper,
            Dictionary<int,string> savedAssignmentFieldNames,
            IEditablePrjTask editableTask,
            TrackedChangeHierarchicalItem editableTaskHI)
        {
            if(editableTask.ChangedAssignments.Count > 0)
            {
                var changedAssnParent = CreateHierarchicalItem(editableTaskHI, $"Changed Assignments", true);
                foreach(var eAssn in editableTask.ChangedAssignments.Values)
                {
                    var trackedA = CreateHierarchicalItem(changedAssnParent, eAssn.ResourceName, true);
                    CreateChangedAssignmentFieldHI(mspHelper, savedAssignmentFieldNames, trackedA, eAssn);
                }
            }
        }

        /// <summary>
        /// Adds <see cref="TrackedChangeHierarchicalItem"/> objects to the <paramref name="parent"/> from the given <paramref name="changesCollection"/>.
        /// </summary>
        /// <param name="changesCollection"></param>
        /// <param name="parent"></param>
        /// <param name="parentName"></param>
        /// <param name="mspHelper"></param>
        /// <param name="savedTaskFieldNames"></param>
        /// <param name="savedAssignmentFieldNames"></param>
        private static void AddHierarchicalItemsFromCollection(
            IEnumerable<IAcceptableTrackedChange> changesCollection,
            TrackedChangeHierarchicalItem parent,
            string parentName,
            IMSPHelper mspHelper,
            Dictionary<int, string> savedTaskFieldNames = null,
            Dictionary<int, string> savedAssignmentFieldNames = null)
        {
            // An empty collection returns before the group row is made, so no header is added.
            if(changesCollection.Count() == 0)
            {
                return;
            }

            var parentChildren = CreateHierarchicalItem(parent, parentName, true);
            foreach(var change in changesCollection)
            {
                // The branches are tried in order: a changed task field, then a dependency, then
                // an assignment, then a snapshot. A change that matches none of them adds no row.
                if(change.EventType == AcceptableChangeType.ChangedTaskField)
                {
                    string name = GetSavedFieldName(mspHelper, savedTaskFieldNames, change as ChangedFieldValue<IEditablePrjTask>);
                    CreateHierarchicalItem(parentChildren, name, false,
                        change.ChangeMessage, change);
                }
                else if (change.NodeType == TrackedChangeNodeType.Dependency)
                {
                    var changedDep = change as ITrackedPrjDependency;
                    CreateHierarchicalItem(parentChildren, changedDep.TrackingUniqueID, false,
                    change.ChangeMessage, change);
                }
                else if(change.NodeType == TrackedChangeNodeType.Assignment)
                {
                    var tA = change as ITrackedPrjAssignment;
                    // Only added assignments are marked as needing children. If the change carries
                    // no message, the description is an empty string.
                    var trackedA = CreateHierarchicalItem(parentChildren, tA.ResourceName,
                        tA.ChangeType == TrackedChangeType.Added, (tA as IAcceptableTrackedChange)?.ChangeMessage ?? string.Empty, change);

                    // Editable assignments also get one child row per changed field.
                    if(tA is IEditablePrjAssignment editableA)
                    {
                        CreateChangedAssignmentFieldHI(mspHelper, savedAssignmentFieldNames, trackedA, editableA);
                    }
                }
                else if(change is ITrackedSnapshot ta)
                {
                    // The row is named by the snapshot name followed by the selection type's
                    // description in parentheses.
                    var newParent = CreateHierarchicalItem(parentChildren, $"{MSPApplicationUtilities.GetSnapshotName(ta.SnapshotFields)} ({ta.ForType.DescriptionAttr()})",
                        false, ((IAcceptableTrackedChange)ta).ChangeMessage, ta);
                    // Snapshots taken for selected tasks are flagged to show condensed
                    // information.
                    if(ta.ForType == MSPSelectionOption.SelectedTasks)
                    {
                        newParent.CondenseInformation = true;
                    }
                }
            }
        }

        /// <summary>
        /// Adds one child row per changed field of an assignment. Custom assignment fields get a "
        /// (Task Usage)" or " (Resource Usage)" suffix, decided by the field key.
        /// </summary>
        private static void CreateChangedAssignmentFieldHI(IMSPHelper mspHelper,
            Dictionary<int,string> savedAssignmentFieldNames,
            TrackedChangeHierarchicalItem trackedA,
            IEditablePrjAssignment ea)
        {
            if(ea.ChangedFieldValues.Count == 0)
            {
                return;
            }
            foreach(var cf in ea.ChangedFieldValues)
            {
                // The cache stores the name without the suffix. The suffix is added only to this
                // row's local copy.
                string name = GetSavedFieldName(mspHelper, savedAssignmentFieldNames, cf.Value); 
                if(MSPAssignmentUtilities.IsAssignmentFieldCustom(cf.Key))
                {
                    if(MSPAssignmentUtilities.IsAssignmentFieldFromTaskUsage(cf.Key))
                    {
                        name += " (Task Usage)";
                    }
                    else
                    {
                        name += " (Resource Usage)";
                    }
                }
                CreateHierarchicalItem(trackedA, name, false, cf.Value.ChangeMessage, cf.Value);
            }
        }

        /// <summary>
        /// Returns the display name for a changed field, keyed in the cache by the field it writes
        /// to. On a miss the name is resolved once and cached.
        /// </summary>
        private static string GetSavedFieldName(IMSPHelper mspHelper, Dictionary<int, string> savedFieldNames, IChangedFieldValue changedField)
        {
            string name;
            // TryGetValue leaves name null on a miss, so the whitespace check below treats a
            // missing key and a blank cached name the same way.
            savedFieldNames.TryGetValue(changedField.WriteToField, out name);
            if(string.IsNullOrWhiteSpace(name))
            {
                // Task fields are resolved through the project's field list. Assignment fields are
                // resolved through the application's constant-to-name conversion. Any other event
                // type leaves name null.
                if(changedField.EventType == AcceptableChangeType.ChangedTaskField)
                {
                    name = mspHelper.Fields.GetMSPField((Microsoft.Office.Interop.MSProject.PjField)changedField.WriteToField).FullName;
                }
                else if(changedField.EventType == AcceptableChangeType.ChangedAssignmentField)
                {
                    name = mspHelper.Application.AssignmentFieldConstantToFieldName((Microsoft.Office.Interop.MSProject.PjAssignmentField)changedField.WriteToField);
                }

                savedFieldNames.Add(changedField.WriteToField, name);
            }
            // The verbose message is set on every call, including cache hits, so each change gets
            // it and not just the first one with that field.
            changedField.SetVerboseChangeMessage(name);
            return name;
        }

        /// <summary>
        /// Creates a hierarchical item to be displayed int he change tracking summary window.
        /// </summary>
        /// <param name="name">The name displayed in the <see cref="MainWindow"/>'s data grid.</param>
        /// <param name="changeType">The description of the change type displayed in the <see cref="MainWindow"/>'s data grid.</param>
        /// <returns></returns>
        private static TrackedChangeHierarchicalItem CreateHierarchicalItem(TrackedChangeHierarchicalItem parent, string name, bool mustHaveChildren, string description = "", IAcceptableTrackedChange trackedChange = null)
        {
            // ChangeNumber is filled in only when a tracked change is given. Group and header rows
            // leave it unset.
            var hI = new TrackedChangeHierarchicalItem () { Name = name, ChangeDescription = description,
                MustHaveChildren = mustHaveChildren, TrackedChange = trackedChange };
            if(trackedChange != null)
            {
                hI.ChangeNumber = trackedChange.ChangeNumber.ToString();
            }
            // The child records its parent before it is added to the parent's children, so the
            // links run both ways.
            hI.Parent = parent;
            parent.Add(hI, false);
            return hI;
        }
        //------------------------------------------
        #endregion
        //------------------------------------------
    }

 
}
