/*
 * Builds and acts on the summary page of a change import, where tracked project changes from an
 * ImportableChanges set are shown as a checkable tree and then applied to the active Microsoft
 * Project plan. When changes arrive through navigation or after the importer settings are saved,
 * SetTrackedChangeHierarchicalItems builds the tree with ChangeTrackingSummaryHelper and then
 * prunes every change that the importer settings reject. The accept-all command sends the checked
 * changes, ordered by change number, one by one to the change importer and records each attempt.
 * If any change is not accepted, the user can export those attempts to an Excel log. The
 * step-through command instead hands the tree to the single-change page. IsBusy is shared by these
 * paths and gates both commands.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using OfficeOpenXml;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.ProgressIndication;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Events;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Importing;
using TalteRo.ChangeTracking.Snapshots;
using TalteRo.ChangeTracking.Tasks;
using MibeTra.Models;
using MibeTra.ViewModels.ChangeTracking;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterSummaryPageViewModel :
         BRASATECChangeImporterBrowserBase,
        INavigationAware
    {
        /// <summary>
        /// The set of changes being imported, assigned in AcceptImportableChanges; the tree is
        /// built from it and it is reused when accepted tasks require the remaining changes to be
        /// updated.
        /// </summary>
        public ImportableChanges ChangesToImport
        {
            get { return _changesToImport; }
            set { SetProperty(ref _changesToImport, value); }
        }

        /// <summary>
        /// Holds every node of the change tree in one flat list, including categories, tasks and
        /// individual changes, while each node's Parent and Children links give the tree its shape.
        /// Because of this, removing a node means taking it out of both this list and its parent's
        /// Children, which is what RemoveHierarchicalItems does.
        /// </summary>
        public ObservableCollection<TrackedChangeHierarchicalItem> TrackedChangeHieracrchicalItems
        {
            get { return _trackedChangeHieracrchicalItems; }
            set { SetProperty(ref _trackedChangeHieracrchicalItems, value); }
        }

        /// <summary>
        /// Bindable flag for the view; set and read outside the code shown here.
        /// </summary>
        public bool IsSteppingThroughChanges
        {
            get { return _isSteppingThroughChanges; }
            set { SetProperty(ref _isSteppingThroughChanges, value); }
        }

        /// <summary>
        /// Turns true once a change set has been received and its tree has been built in
        /// AcceptImportableChanges.
        /// </summary>
        public bool CanImportChanges
        {
            get { return _canImportChanges; }
            set { SetProperty(ref _canImportChanges, value); }
        }

        /// <summary>
        /// True only while ExecuteAcceptAllChangesCommand is applying changes, from before the
        /// first change until after the optimizer is released.
        /// </summary>
        public bool IsAcceptingAllChanges
        {
            get { return _isAcceptingAllChanges; }
            set { SetProperty(ref _isAcceptingAllChanges, value); }
        }

        /// <summary>
        /// The base class receives the Project helper, region manager and change importer; the rest
        /// are kept here for progress reporting, event subscription, logging and the Excel export.
        /// </summary>
        public ChangeImporterSummaryPageViewModel(IMSPHelper mspHelper,
                    ISSIChangeImporter changeImporter,
            IRegionManager regionManager,
            IProgressKeeper pk,
            IEventAggregator ea,
            IAldeTix brasatecApp,
            ISSIExcelHelper xlHelper) : base(mspHelper, regionManager, changeImporter)
        {
            _savedFields = new List<IMSPField>();
            _trackedChangeHieracrchicalItems = new ObservableCollection<TrackedChangeHierarchicalItem>();

            _pk = pk;
            _eventAggregator = ea;
            _brasatecApp = brasatecApp;
            _xlHelper = xlHelper;

            // ObservesProperty makes Prism re-query CanExecute whenever IsBusy raises a change
            // notification, so both buttons disable and re-enable as IsBusy flips without any
            // manual RaiseCanExecuteChanged call.
            StepThroughChangesCommand.ObservesProperty(() => IsBusy);
            AcceptAllChangesCommand.ObservesProperty(() => IsBusy);
        }

        /// <summary>
        /// Handler for the ChangeImportingSettingsSaved event, subscribed while this page is
        /// navigated to. It reloads the project-level settings and the UID dictionary before
        /// cleaning the changes, because CleanChangesForImport receives both, and then rebuilds the
        /// tree so the pruning reflects the new settings.
        /// </summary>
        private void AfterChangeImporterSettingsSaved()
        {
            IsBusy = true;
            _changeImporter.Settings.GetProjectLevelSettings();
            _changeImporter.LoadUidDictionary();
            // The mismatched-resource dialog method is passed as a callback, so cleaning can ask
            // the user during this call.
            ChangesToImport.CleanChangesForImport(_mspHelper.Application.ActiveProject, _changeImporter.GetUidDictionary(), _changeImporter.Settings, ShowMismatchedResourceReplacerDialog);
            // This call sets IsBusy back to false when it finishes, so the assignment that follows
            // it only repeats that state.
            SetTrackedChangeHierarchicalItems();
            IsBusy = false;

            return;
        }

        /// <summary>
        /// Rebuilds the whole tree from ChangesToImport: it clears the list, fills it through the
        /// summary helper, removes what the settings reject, and refreshes each node's status text.
        /// With no change set it returns at once and leaves the current list unchanged.
        /// </summary>
        private void SetTrackedChangeHierarchicalItems()
        {
            if (ChangesToImport == null)
                return;

            TrackedChangeHieracrchicalItems.Clear();
            IsBusy = true;

            // The helper fills the shared collection in place, which is why it is cleared first;
            // skipping the clear would leave nodes from the previous build beside the new ones.
            ChangeTrackingSummaryHelper.SetTrackedChangesHierarchy(ChangesToImport, TrackedChangeHieracrchicalItems, _mspHelper, _pk);
            RemoveUnacceptableChanges();
            RefreshChangeStatusMessages();

            IsBusy = false;

            return;
        }

        /// <summary>
        /// Asks every node to recompute its status message, which runs after pruning and again
        /// after an accept-all run, once the accepted flags have changed.
        /// </summary>
        private void RefreshChangeStatusMessages()
        {
            foreach (var item in TrackedChangeHieracrchicalItems)
            {
                item.RefreshChangeStatusMessage();
            }
        }

        /// <summary>
        /// Sets check, visibility and expansion of category nodes from the importer settings,
        /// matching nodes by their display Name and, for per-task categories, by the Name of their
        /// grandparent (item.Parent.Parent), that is, the top-level "Added Tasks" or "Changed
        /// Tasks" group the task sits under. Each node starts fully visible and checked, and a
        /// later matching rule overrides an earlier one.
        /// </summary>
        private void SetTrackedChangesSelections()
        {
            foreach (var item in TrackedChangeHieracrchicalItems)
            {
                item.IsChecked = true;
                item.IsVisible = true;
                item.IsExpanded = true;

                // Top-level groups are switched on or off as a whole by their accept flag; for
                // example, with AcceptDeletedTasks false the "Deleted Tasks" group becomes
                // unchecked, collapsed and hidden.
                if (item.Name == "Deleted Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.AcceptDeletedTasks;
                    item.IsExpanded = _changeImporter.Settings.AcceptDeletedTasks;
                    item.IsVisible = _changeImporter.Settings.AcceptDeletedTasks;
                }

                if (item.Name == "Added Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedTasks;
                    item.IsExpanded = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedTasks;
                    item.IsVisible = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedTasks;
                }

                if (item.Name == "Changed Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                    item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                    item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedTasks;
                }

                // The same category name means different settings depending on the grandparent, so
                // "Changed Fields" under an added task follows AddedTaskImportOptions and under a
                // changed task follows ChangedTaskImportOptions.
                if (item.Name == "Changed Fields" &&
                    item.Parent.Parent.Name == "Added Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.AddedTaskImportOptions.AcceptChangedFields;
                    item.IsExpanded = _changeImporter.Settings.AddedTaskImportOptions.AcceptChangedFields;
                    item.IsVisible = _changeImporter.Settings.AddedTaskImportOptions.AcceptChangedFields;
                }

                if (item.Name == "Added Predecessors" ||
                    item.Name == "Added Successors")
                {
                    if (item.Parent.Parent.Name == "Added Tasks")
                    {
                        item.IsChecked = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedDependencies;
                        item.IsExpanded = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedDependencies;
                        item.IsVisible = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedDependencies;
                    }
                }

                if (item.Name == "Changed Fields" &&
                    item.Parent.Parent.Name == "Changed Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedFields;
                    item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedFields;
                    item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedFields;
                }

                if (item.Name == "Added Predecessors" ||
                    item.Name == "Added Successors")
                {
                    if (item.Parent.Parent.Name == "Changed Tasks")
                    {
                        item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedDependencies;
                        item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedDependencies;
                        item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedDependencies;
                    }
                }

                if (item.Name == "Deleted Predecessors" ||
                    item.Name == "Deleted Successors")
                {
                    if (item.Parent.Parent.Name == "Changed Tasks")
                    {
                        item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedDependencies;
                        item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedDependencies;
                        item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedDependencies;
                    }
                }

                if (item.Name == "Changed Predecessors" ||
                    item.Name == "Changed Successors")
                {
                    if (item.Parent.Parent.Name == "Changed Tasks")
                    {
                        item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedDependencies;
                        item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedDependencies;
                        item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedDependencies;
                    }
                }

                if (item.Name == "Added Assignments" &&
                    item.Parent.Parent.Name == "Added Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedAssignments;
                    item.IsExpanded = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedAssignments;
                    item.IsVisible = _changeImporter.Settings.AddedTaskImportOptions.AcceptAddedAssignments;
                }

                if (item.Name == "Added Assignments" &&
                    item.Parent.Parent.Name == "Changed Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedAssignments;
                    item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedAssignments;
                    item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedAssignments;
                }

                if (item.Name == "Deleted Assignments" &&
                    item.Parent.Parent.Name == "Changed Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedAssignments;
                    item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedAssignments;
                    item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedAssignments;
                }

                if (item.Name == "Changed Assignments" &&
                    item.Parent.Parent.Name == "Changed Tasks")
                {
                    item.IsChecked = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedAssignments;
                    item.IsExpanded = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedAssignments;
                    item.IsVisible = _changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedAssignments;
                }

                if (item.Name == "Set Baseline Plans")
                {
                    item.IsChecked = _changeImporter.Settings.AcceptSetBaselinePlans;
                    item.IsExpanded = _changeImporter.Settings.AcceptSetBaselinePlans;
                    item.IsVisible = _changeImporter.Settings.AcceptSetBaselinePlans;
                }

                if (item.Name == "Set Interim Plans")
                {
                    item.IsChecked = _changeImporter.Settings.AcceptSetInterimPlans;
                    item.IsExpanded = _changeImporter.Settings.AcceptSetInterimPlans;
                    item.IsVisible = _changeImporter.Settings.AcceptSetInterimPlans;
                }

                if (item.Name == "Cleared Interim Plans")
                {
                    item.IsChecked = _changeImporter.Settings.AcceptClearedInterimPlans;
                    item.IsExpanded = _changeImporter.Settings.AcceptClearedInterimPlans;
                    item.IsVisible = _changeImporter.Settings.AcceptClearedInterimPlans;
                }

                // A hidden parent hides its child. This reads the parent's state as already
                // decided in this pass only when the parent appears earlier in the collection than
                // the child.
                if (item.Parent != null)
                {
                    if (!item.Parent.IsVisible)
                    {
                        item.IsChecked = false;
                        item.IsVisible = false;
                        item.IsExpanded = false;
                    }
                }
            }

            // Hides container nodes whose children are all hidden, and repeats the pass until one
            // hides nothing, because hiding a category can leave its task with no visible
            // children, which is then hidden on the next pass. An empty Children also satisfies
            // All, so a visible container with no children is hidden too.
            bool loopMore;
            do
            {
                loopMore = true;

                foreach (var item in TrackedChangeHieracrchicalItems)
                {
                    if (item.MustHaveChildren)
                    {
                        if (item.IsVisible)
                        {
                            if (item.Children.All(x => !x.IsVisible))
                            {
                                loopMore = false;
                                item.IsChecked = false;
                                item.IsExpanded = false;
                                item.IsVisible = false;
                            }
                        }
                    }
                }
            } while (!loopMore);
        }

        /// <summary>
        /// Removes from the tree every change whose type the importer settings do not accept, then
        /// removes the changes and snapshot references that depend on rejected added tasks, and
        /// finally removes containers left empty. Each node's check, visibility and expansion is
        /// reset to true along the way.
        /// </summary>
        private void RemoveUnacceptableChanges()
        {
            var listOfItemsToRemove = new List<TrackedChangeHierarchicalItem>();
            var uidsOfAddedTasksToRemove = new HashSet<string>();
            var snapshotsWithRelevantUIDS = new List<ITrackedSnapshot>();

            foreach (var item in TrackedChangeHieracrchicalItems)
            {
                // These resets apply to every node, including category and task nodes that have no
                // tracked change.
                item.IsChecked = true;
                item.IsVisible = true;
                item.IsExpanded = true;

                if (item.HasTrackedChange)
                {
                    // Added tasks are rejected as a group, and their tracking UIDs are collected
                    // so that the later pass can also drop changes that refer to these tasks.
                    if (item.TrackedChange.EventType == AcceptableChangeType.AddedTask)
                    {
                        if (!_changeImporter.Settings.AddedTaskImportOptions.AcceptAddedTasks)
                        {
                            listOfItemsToRemove.Add(item);
                            var addedTask = item.TrackedChange as AddedPrjTask;
                            uidsOfAddedTasksToRemove.Add(addedTask.TrackingUniqueID);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.DeletedTask)
                    {
                        if (!_changeImporter.Settings.AcceptDeletedTasks)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.AddedDependency)
                    {
                        var addedDependency = item.TrackedChange as AddedPrjDependency;

                        // Whether an added dependency is kept depends on its parent kind: under an
                        // added task it follows AddedTaskImportOptions, and under a changed task
                        // ChangedTaskImportOptions.
                        if (addedDependency.Parent is AddedPrjTask)
                        {
                            if (!_changeImporter.Settings.AddedTaskImportOptions.AcceptAddedDependencies)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }

                        if (addedDependency.Parent is ChangedPrjTask)
                        {
                            if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedDependencies)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.DeletedDependency)
                    {
                        if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedDependencies)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.ChangedDependency)
                    {
                        if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedDependencies)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.ChangedTaskField)
                    {
                        var changedField = item.TrackedChange as ChangedFieldValue<IEditablePrjTask>;
                        if (changedField.Parent is AddedPrjTask)
                        {
                            if (!_changeImporter.Settings.AddedTaskImportOptions.AcceptChangedFields)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }

                        if (changedField.Parent is ChangedPrjTask)
                        {
                            if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedFields)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }

                        // A changed field on an ignored task field is removed no matter which kind
                        // of task it belongs to. The same node can therefore be listed twice, and
                        // the second removal simply finds nothing to remove.
                        if (_changeImporter.Settings.TaskFieldsToIgnore.Contains((Microsoft.Office.Interop.MSProject.PjField)changedField.RecordedField))
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }
                    if (item.TrackedChange.EventType == AcceptableChangeType.AddedAssignment)
                    {
                        var addedAssignment = item.TrackedChange as AddedPrjAssignment;

                        if (addedAssignment.Parent is AddedPrjTask)
                        {
                            if (!_changeImporter.Settings.AddedTaskImportOptions.AcceptAddedAssignments)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }

                        if (addedAssignment.Parent is ChangedPrjTask)
                        {
                            if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptAddedAssignments)
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.DeletedAssignment)
                    {
                        if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptDeletedAssignments)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.ChangedAssignment)
                    {
                        if (!_changeImporter.Settings.ChangedTaskImportOptions.AcceptChangedAssignments)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    // Assignment field changes are filtered only by the ignored-field list, not by
                    // an accept flag.
                    if (item.TrackedChange.EventType == AcceptableChangeType.ChangedAssignmentField)
                    {
                        var changedAssignment = item.TrackedChange as ChangedFieldValue<IEditablePrjAssignment>;
                        if (_changeImporter.Settings.AssignmentFieldsToIgnore.Contains((Microsoft.Office.Interop.MSProject.PjAssignmentField)changedAssignment.RecordedField))
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    // Baseline and interim plan changes are governed by project-wide flags, not by
                    // the added/changed task options.
                    if (item.TrackedChange.EventType == AcceptableChangeType.SetBaselinePlan)
                    {
                        if (!_changeImporter.Settings.AcceptSetBaselinePlans)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.SetInterimPlan)
                    {
                        if (!_changeImporter.Settings.AcceptSetInterimPlans)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }

                    if (item.TrackedChange.EventType == AcceptableChangeType.ClearedInterimPlan)
                    {
                        if (!_changeImporter.Settings.AcceptClearedInterimPlans)
                        {
                            listOfItemsToRemove.Add(item);
                        }
                    }
                }
            }

            // The first removal runs before the UID pass so the nodes of the rejected tasks
            // themselves are already gone, and the list is cleared so it can be reused for the
            // next pass.
            RemoveHierarchicalItems(listOfItemsToRemove);
            listOfItemsToRemove.Clear();

            // Remove any items that have UIDs contained in the uidsOfAddedTasksToRemove
            // This will remove added dependencies from a task that was removed
            if (uidsOfAddedTasksToRemove.Count > 0)
            {
                // Any change carrying the tracking UID of a rejected added task is removed, for
                // example a dependency that points to that task. Snapshot changes are kept, but
                // the rejected UIDs are taken out of the set of tasks they will snapshot.
                foreach (var item in TrackedChangeHieracrchicalItems)
                {
                    if (item.HasTrackedChange)
                    {
                        // A change that exposes a tracking UID is checked against the rejected
                        // set; only changes without one fall to the snapshot branch.
                        var trackedItem = item.TrackedChange as IHasTrackingUID;

                        if (trackedItem != null)
                        {
                            if (uidsOfAddedTasksToRemove.Contains(trackedItem.TrackingUniqueID))
                            {
                                listOfItemsToRemove.Add(item);
                            }
                        }
                        else
                        {
                            var snapshotItem = item.TrackedChange as ITrackedSnapshot;
                            if (snapshotItem != null)
                            {
                                foreach (var uid in uidsOfAddedTasksToRemove)
                                {
                                    if (snapshotItem.TrackingUniqueIDsToSnapshot.Contains(uid))
                                    {
                                        snapshotItem.TrackingUniqueIDsToSnapshot.Remove(uid);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Removes the changes that depend on rejected tasks before the empty-container sweep,
            // so containers emptied by this step are caught by the sweep.
            RemoveHierarchicalItems(listOfItemsToRemove);
            listOfItemsToRemove.Clear();

            // Remove any empty fields categories or tasks
            bool loopMore;
            // Removes containers that must have children but have none. It repeats because
            // removing an empty category can leave its task or group empty; the loop ends after a
            // pass that finds no such node. The list is not cleared between passes, but nodes
            // already removed are no longer in the collection.
            do
            {
                loopMore = true;
                foreach (var item in TrackedChangeHieracrchicalItems)
                {
                    if (item.MustHaveChildren)
                    {
                        if (item.Children.Count == 0)
                        {
                            loopMore = false;
                            listOfItemsToRemove.Add(item);
                        }
                    }
                }

                RemoveHierarchicalItems(listOfItemsToRemove);
            } while (!loopMore);
        }

        /// <summary>
        /// Removes each node from the flat list and, if it has a parent, from that parent's
        /// Children, keeping the two views of the tree consistent. A removed node's own children
        /// are not touched here; they stay in the flat list unless they are listed too.
        /// </summary>
        private void RemoveHierarchicalItems(List<TrackedChangeHierarchicalItem> itemsToRemove)
        {
            // The flat collection is not the one being enumerated here, so removing from it inside
            // this ForEach is allowed.
            itemsToRemove.ForEach((item) =>
            {
                TrackedChangeHieracrchicalItems.Remove(item);
                if (item.Parent != null)
                {
                    item.Parent.Children.Remove(item);
                }
            });
        }

        #region StepThroughChanges Command

        private DelegateCommand _stepThroughChangesCommand = null;
        /// <summary>
        /// Created lazily on first access and then reused, so the ObservesProperty call in the
        /// constructor and the bound view use the same command instance.
        /// </summary>
        public DelegateCommand StepThroughChangesCommand =>
            _stepThroughChangesCommand ?? (_stepThroughChangesCommand = new DelegateCommand(ExecuteStepThroughChangesCommand, CanExecuteStepThroughChangesCommand));

        /// <summary>
        /// Opens the single-change page in the importer region, handing it the whole tree and the
        /// change with the lowest ChangeNumber as the starting point. Nothing happens when the tree
        /// is empty.
        /// </summary>
        private void ExecuteStepThroughChangesCommand()
        {
            if (TrackedChangeHieracrchicalItems.Count == 0)
                return;

            string target = "ChangeImporterSingleChangePage";

            // Only nodes carrying a tracked change count; for changes numbered 5, 2 and 9 the page
            // starts at 2. If no node has a change, FirstOrDefault gives null and that null is
            // what gets passed.
            var firstItem = TrackedChangeHieracrchicalItems
                                .Where(x => x.HasTrackedChange)
                                .OrderBy(x => x.TrackedChange.ChangeNumber)
                                .FirstOrDefault();

            NavigationParameters navParams = new NavigationParameters();
            navParams.Add("ChangeHierarchy", TrackedChangeHieracrchicalItems);
            navParams.Add("CurrentChange", firstItem);

            // The receiving page reads the hierarchy and the current change by these two parameter
            // keys.
            _regionManager.Regions["BRASATECChangeImporter"].RequestNavigate(target, navParams);
        }

        private bool CanExecuteStepThroughChangesCommand()
        {
            return !IsBusy;
        }

        #endregion

        #region AcceptAllChanges Command

        private DelegateCommand _acceptAllChangesCommand = null;
        public DelegateCommand AcceptAllChangesCommand =>
            _acceptAllChangesCommand ?? (_acceptAllChangesCommand = new DelegateCommand(ExecuteAcceptAllChangesCommand, CanExecuteAcceptAllChangesCommand));

        /// <summary>
        /// Applies every checked change to the active project in ChangeNumber order, records one
        /// AttemptedImportedChangeInfo per change, and at the end either reports success or offers
        /// to export the attempts. IsBusy stays true until after the message boxes close.
        /// </summary>
        private void ExecuteAcceptAllChangesCommand()
        {
            IsAcceptingAllChanges = true;
            IsBusy = true;

            // The importer is pointed at the project active at this moment, so the changes go into
            // that plan.
            _changeImporter.ImportingProject = _mspHelper.Application.ActiveProject;

            // Only nodes with a tracked change are collected; checked category and task nodes
            // carry none and are skipped.
            List<IAcceptableTrackedChange> checkedChanges = TrackedChangeHieracrchicalItems
                                                            .Where(x => x.IsChecked && x.HasTrackedChange)
                                                            .Select(x => x.TrackedChange)
                                                            .ToList();

            // The progress maximum equals the number of changes, and AcceptCheckedChange advances
            // the progress exactly once per change on every path.
            _pk.Message = "Accepting Changes...";
            _pk.Value = 0;
            _pk.Max = checkedChanges.Count;

            // Ordering by ChangeNumber matters because a change can depend on earlier added items;
            // for example, a dependency numbered 7 that needs the task added as change 4 only
            // becomes acceptable once 4 has been applied.
            checkedChanges = checkedChanges.OrderBy(x => x.ChangeNumber).ToList();

            // OptimizeStart and OptimizeEnd bracket the whole batch; OptimizeEnd sits after the
            // catch so it runs even when a change throws.
            _mspHelper.Optimizer.OptimizeStart(false);

            var importedChangeInfoCollection = new List<AttemptedImportedChangeInfo>();

            // An exception is logged and ends the loop, so changes after the failing one are not
            // attempted and get no entry in the collection.
            try
            {
                foreach (var item in checkedChanges)
                {
                    AttemptedImportedChangeInfo importInfo = AttemptedImportedChangeInfo.Create(AcceptCheckedChange(item), item);
                    importedChangeInfoCollection.Add(importInfo);
                }
            }
            catch (Exception ex)
            {
                _brasatecApp.Logger.Log(ex.Message);
                _brasatecApp.Logger.Log(ex.StackTrace);
            }

            // Called after the loop regardless of whether it stopped early.
            _mspHelper.Application.ActiveProject.ShowAll(false);
            _mspHelper.Optimizer.OptimizeEnd();

            IsAcceptingAllChanges = false;
            RefreshChangeStatusMessages();

            // With no checked changes All returns true, so the success message also shows when
            // nothing was accepted. Otherwise a change left unaccepted, including one skipped
            // after an exception, leads to the prompt.
            if (checkedChanges.All(c => c.Accepted))
            {
                MessageBox.Show("All checked changes have been accepted!", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (MessageBox.Show("Not all changes were able to be made.\n\nWould you like to download the log?", "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
            {
                // The log contains only the attempts recorded before any exception.
                ExportChangeImportInfoCollection(importedChangeInfoCollection);
            }

            IsBusy = false;
        }

        /// <summary>
        /// Writes the attempt records to a new .xlsx workbook in an "Exports\Change Import Results"
        /// folder under the user app data directory, then opens it. Any failure is logged and
        /// reported with an error box and is not rethrown.
        /// </summary>
        private void ExportChangeImportInfoCollection(List<AttemptedImportedChangeInfo> importedChangeInfoCollection)
        {
            try
            {
                string saveLocationDir = Path.Combine(_brasatecApp.SSIUserAppDataDirectory, "Exports", "Change Import Results");
                // The file name combines the active project's name without extension,
                // "_ChangeImportLog_" and the current local time formatted yyyyMMdd_HHmmss.
                string fileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()}_ChangeImportLog_{DateTime.Now.ToString("yyyyMMdd_HHmmss")}.xlsx";

                string saveFilePath = Path.Combine(saveLocationDir, fileName);

                FileInfo newFile = new FileInfo(saveFilePath);

                // Creates the folder on first export so that saving the package does not fail on a
                // missing path.
                if (!newFile.Directory.Exists)
                {
                    newFile.Directory.Create();
                }

                // An existing file of the same name is deleted so the package starts from an empty
                // workbook instead of loading the old one.
                if (newFile.Exists)
                {
                    newFile.Delete();
                }

                // The ExcelPackage is disposed by the using block once the sheet has been built
                // and saved.
                using (ExcelPackage ep = new ExcelPackage(newFile))
                {
                    _xlHelper.CreateExcelSheetFromList(importedChangeInfoCollection, ep, "Change Import Log");
                    // Sets the last used column of the first sheet to width 75 so its text is
                    // easier to read.
                    ep.Workbook.Worksheets[0].Columns[ep.Workbook.Worksheets[0].Columns.EndColumn].Width = 75;
                    ep.Save();
                }

                // Process.Start is given the saved file path; a failure here is caught below like
                // the earlier steps.
                Process.Start(newFile.FullName);
            }
            catch (Exception ex)
            {
                _brasatecApp.Logger.Log(ex.Message);
                _brasatecApp.Logger.Log(ex.StackTrace);

                MessageBox.Show("An error occured while creating the log file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private bool CanExecuteAcceptAllChangesCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Applies one change through the change importer and returns its result. A change whose
        /// CanAccept is false is not attempted; if it is waiting on added items, the message lists
        /// their change numbers, otherwise the default failure message is returned. Every other
        /// change is sent to the importer method for its event type, and an event type with no
        /// branch here keeps the default failure result.
        /// </summary>
        private AttemptedAcceptedChangeResult AcceptCheckedChange(IAcceptableTrackedChange change)
        {
            // Default result, returned unchanged for a blocked change without contingencies and
            // for any event type not handled below.
            var attemptAcceptChangeResults = new AttemptedAcceptedChangeResult { Success = false, Message = "Change cannot be made in the target project" };

            // The early return advances the progress itself, because the increment at the end of
            // the method is skipped on this path.
            if (change.CanAccept == false)
            {
                _pk.IncrementProgressValue();

                var changeWithContingency = change as IPossibilyContingentOnAddedItems;

                if (changeWithContingency != null)
                {
                    if (changeWithContingency.Contingencies.Count > 0)
                    {
                        // For contingencies numbered 4 and 7 the message reads "The following must
                        // be accepted before this change can be made: Change # 4, 7".
                        var changeContingentNumbers = changeWithContingency.Contingencies.Select(x => x.ChangeNumber).ToList();

                        var needItems = "The following must be accepted before this change can be made: Change # " + string.Join(", ", changeContingentNumbers);

                        return new AttemptedAcceptedChangeResult { Success = false, Message = needItems };
                    }
                }

                return attemptAcceptChangeResults;
            }

            // After a deleted task is accepted, it is taken out of the tracked dependencies in
            // ChangesToImport, so remaining changes no longer refer to it.
            if (change.EventType == AcceptableChangeType.DeletedTask)
            {
                var task = change as DeletedPrjTask;

                attemptAcceptChangeResults = _changeImporter.AcceptDeletedTask(task);

                if (task.Accepted)
                {
                    ChangesToImport.RemoveDeletedTaskFromTrackedDependencies(task);
                }
            }
            else if (change.EventType == AcceptableChangeType.AddedTask)
            {
                var addedTask = change as AddedPrjTask;
                // The tracking UID is read before the accept call, so this value is the one passed
                // to UpdateChangesAfterAddedTask and matched against node names afterwards.
                string oldTrackingUID = addedTask.TrackingUniqueID;

                attemptAcceptChangeResults = _changeImporter.AcceptAddedTask(addedTask);

                if (addedTask.Accepted)
                {
                    // Runs only when the task was accepted; the remaining acceptable changes of
                    // the set are updated relative to the newly added task.
                    _changeImporter.UpdateChangesAfterAddedTask(ChangesToImport.GetListOfAcceptableChanges(), addedTask, oldTrackingUID);

                    // Every node refreshes its description first, then the added task's node and
                    // any node whose Name still equals the old UID are renamed to the task's name.
                    TrackedChangeHieracrchicalItems.ToList().ForEach(x => x.RefreshChangeDescription());

                    TrackedChangeHieracrchicalItems.First(x => x.TrackedChange == addedTask).Name = addedTask.Name;
                    // ToList takes a snapshot of the matching nodes before renaming, so the Where
                    // is not evaluated while names are being changed.
                    TrackedChangeHieracrchicalItems.Where(x => x.Name == oldTrackingUID).ToList().ForEach(x => x.Name = addedTask.Name);
                }
            }
            else if (change.EventType == AcceptableChangeType.ChangedTaskField)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptChangedTaskField(change as ChangedFieldValue<IEditablePrjTask>);
            }
            else if (change.EventType == AcceptableChangeType.DeletedDependency)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptDeletedDependency(change as DeletedPrjDependency);
            }
            else if (change.EventType == AcceptableChangeType.AddedDependency)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptAddedDependency(change as AddedPrjDependency);
            }
            else if (change.EventType == AcceptableChangeType.ChangedDependency)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptChangedDependency(change as ChangedPrjDependency);
            }
            else if (change.EventType == AcceptableChangeType.DeletedAssignment)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptDeletedAssignment(change as DeletedPrjAssignment);
            }
            else if (change.EventType == AcceptableChangeType.AddedAssignment)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptAddedAssignment(change as AddedPrjAssignment);
            }
            else if (change.EventType == AcceptableChangeType.ChangedAssignmentField)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptChangedAssignmentField(change as ChangedFieldValue<IEditablePrjAssignment>);
            }
            else if (change.EventType == AcceptableChangeType.SetBaselinePlan)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptSetBaselinePlan(change as TrackedSetBaselinePlan, true);
            }
            else if (change.EventType == AcceptableChangeType.SetInterimPlan)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptSetInterimPlan(change as TrackedSetInterimPlan, true);
            }
            else if (change.EventType == AcceptableChangeType.ClearedInterimPlan)
            {
                attemptAcceptChangeResults = _changeImporter.AcceptClearedInterimPlan(change as TrackedClearedInterimPlan, true);
            }

            // Reached on every non-blocked path, whatever the result, giving one progress step per
            // change.
            _pk.IncrementProgressValue();

            return attemptAcceptChangeResults;
        }

        public void Dispose()
        {

        }

        public void Initialize()
        {

        }

        /// <summary>
        /// Takes the ImportableChanges passed under the "ImportableChanges" key and builds the tree
        /// from it when it is present. In either case it then subscribes to
        /// ChangeImportingSettingsSaved, which OnNavigatedFrom undoes, so settings saved while this
        /// page is shown trigger a rebuild. A null context returns before subscribing.
        /// </summary>
        public void OnNavigatedTo(NavigationContext navigationContext)
        {
            if (navigationContext == null)
                return;

            // The null-conditional on Parameters gives null instead of throwing when no parameters
            // were sent.
            var masterHierarchy = navigationContext.Parameters?.GetValue<ImportableChanges>("ImportableChanges");
            if (masterHierarchy != null)
            {
                AcceptImportableChanges(masterHierarchy);
            }

            ((PubSubEvent)_eventAggregator.GetEvent<ChangeImportingSettingsSaved>()).Subscribe(AfterChangeImporterSettingsSaved);
        }
        #endregion

        /// <summary>
        /// Returning true lets Prism reuse this existing instance for any navigation request to
        /// this view, so OnNavigatedTo runs on the same view model each time.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        /// <summary>
        /// Removes the subscription added in OnNavigatedTo, so the handler stops rebuilding the
        /// tree once this page is left.
        /// </summary>
        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
            ((PubSubEvent)_eventAggregator.GetEvent<ChangeImportingSettingsSaved>()).Unsubscribe(AfterChangeImporterSettingsSaved);
        }

        /// <summary>
        /// Entry point for a new change set: stores it, points the importer at the currently active
        /// project, builds the pruned tree, and then enables importing.
        /// </summary>
        protected override void AcceptImportableChanges(ImportableChanges changes)
        {
            ChangesToImport = changes;
            _changeImporter.ImportingProject = _mspHelper.Application.ActiveProject;

            SetTrackedChangeHierarchicalItems();

            // Set only after the tree has been built, so importing is not enabled while building
            // is still in progress.
            CanImportChanges = true;
        }
    }
}
