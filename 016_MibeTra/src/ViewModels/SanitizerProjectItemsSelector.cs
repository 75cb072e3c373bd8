/*
 * Lets the user sort the custom items of the active Microsoft Project file (views, task and
 * resource tables, groups and filters, macros, summary properties and custom properties) into a
 * keep list and a clear list for the schedule sanitizer. All such items are read into one flat
 * list, and the current item type picks out one slice of it. The sanitizer settings decide which
 * items of that slice start in the clear list. Commands move items between the two collections and
 * add or remove each item's name in the matching settings list, so the settings follow every move.
 * A per-type delete-all flag is mirrored into the settings and, when on, moves every remaining
 * item to the clear list.
 */
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using Prism.Commands;
using Prism.Events;
using TalteRo.Sanitization;
using MibeTra.Models;
using MibeTra.Views;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using CyraVik.Common.Events;
using CyraVik.Common.Extensions;

namespace MibeTra.ViewModels
{
    public partial class SanitizerProjectItemsSelector : MSProjectViewModelBase, IHasEvents, IDisposable
    {

        #region Properties

        #region ItemsToSave

        /// <summary>
        /// Items of the current type whose names are not in the settings list for that type.
        /// ChangeItemsLists replaces the whole collection, so bindings see that through the
        /// property notification, while the commands change the existing collection in place.
        /// </summary>
        public ObservableCollection<SanitizerProjectItem> ItemsToSave
        {
            get { return _itemsToSave; }
            set { SetProperty(ref _itemsToSave, value); }
        }
        private ObservableCollection<SanitizerProjectItem> _itemsToSave; 

        #endregion

        #region ItemsToClear

        /// <summary>
        /// Items of the current type whose names are in the settings list for that type. Each
        /// command that adds or removes an item here makes the same change to the settings, so the
        /// two stay paired.
        /// </summary>
        public ObservableCollection<SanitizerProjectItem> ItemsToClear
        {
            get { return _itemsToClear; }
            set { SetProperty(ref _itemsToClear, value); }
        }
        private ObservableCollection<SanitizerProjectItem> _itemsToClear; 

        #endregion

        #region ProjectItemType

        /// <summary>
        /// Selects which slice of _allItems the two lists show. ChangeProjectItemType sets it and
        /// then rebuilds the lists. The PropertyChanged handler in this class reacts only to
        /// DeleteAll, so assigning this property alone leaves the lists as they were.
        /// </summary>
        public SanitizerProjectItemType ProjectItemType
        {
            get { return _projectItemType; }
            set { SetProperty(ref _projectItemType , value); }
        }
        private SanitizerProjectItemType _projectItemType; 

        #endregion

        #region DeleteAllLabel

        /// <summary>
        /// Caption for the delete-all option of the current type. The SummaryProperty branch of
        /// ChangeItemsLists does not assign it, so for that type the caption keeps whatever the
        /// previous type set.
        /// </summary>
        public string DeleteAllLabel
        {
            get { return _deleteAllLabel; }
            set { SetProperty(ref _deleteAllLabel, value); }
        }
        private string _deleteAllLabel; 

        #endregion

        #region DeleteAll

        /// <summary>
        /// Mirrors the settings flag of the current type. ChangeItemsLists loads it from the
        /// settings, and UpdateDeleteAllInSanitizerSettings writes it back and, when true, moves
        /// every item to the clear list.
        /// </summary>
        public bool DeleteAll
        {
            get { return _deleteAll; }
            set { SetProperty(ref _deleteAll, value); }
        }
        private bool _deleteAll; 
        #endregion

        #endregion

        #region Private Fields

        /// <summary>
        /// Every non-built-in item of every type in the active project. It is cleared and refilled
        /// in place on each load, and ChangeItemsLists filters it by ProjectItemType.
        /// </summary>
        private readonly List<SanitizerProjectItem> _allItems;
        private readonly IEventAggregator _eventAggregator;
        private readonly IScheduleSanitizer _scheduleSanitizer;

        #endregion

        #region Construction and Destruction

        /// <summary>
        /// Builds empty collections, stores the services, reads the project's items, shows the View
        /// slice and only then calls HookupEvents. The lists and the DeleteAll value are therefore
        /// in place before HookupEvents runs.
        /// </summary>
        public SanitizerProjectItemsSelector(IEventAggregator eventAggregator, IMSPHelper mspHelper, IScheduleSanitizer scheduleSanitizer)
        : base(mspHelper)
        {
            _allItems = new List<SanitizerProjectItem>();
            _itemsToSave = new ObservableCollection<SanitizerProjectItem>();
            _itemsToClear = new ObservableCollection<SanitizerProjectItem>();

            //Set values from params
            _eventAggregator = eventAggregator;
            _scheduleSanitizer = scheduleSanitizer;

            // This load must come before ChangeProjectItemType, which only filters _allItems. With
            // no active project the list stays empty, so both collections start empty.
            LoadAllItemsCollection();
            ChangeProjectItemType(SanitizerProjectItemType.View);

            HookupEvents();
        }

        /// <summary>
        /// Only calls UnhookEvents; the collections and the settings are left as they are.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// A window activation can bring a different project to the front. The items are reloaded
        /// from whatever project is active and the lists are rebuilt for the type already selected.
        /// </summary>
        private void _projEvents_WindowActivate(Microsoft.Office.Interop.MSProject.Window activatedWindow)
        {
            RefreshProjectItems();
        }

        /// <summary>
        /// Only a DeleteAll change is handled. ChangeItemsLists relies on this path when it assigns
        /// a new DeleteAll value, so the flag is written to the settings and, if true, every item
        /// is moved.
        /// </summary>
        private void SanitizerProjectItemsSelector_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(DeleteAll))
            {
                UpdateDeleteAllInSanitizerSettings();
            }
        }

        /// <summary>
        /// Reads the custom items of the active project into _allItems, one type after another. It
        /// skips views, tables, groups and filters for which BuiltIn() is true. Macros, summary
        /// property names and unlinked custom property names are added with no such check.
        /// </summary>
        private void LoadAllItemsCollection()
        {
            var proj = _mspHelper.Application.ActiveProject;

            // The Clear call sits inside this test, so with no active project the items from the
            // last load are kept rather than emptied.
            if (proj != null)
            {
                //Clear collection
                _allItems.Clear();

                // The views come from a second read of Application.ActiveProject, while every
                // other collection here is read through proj.
                foreach (Microsoft.Office.Interop.MSProject.View tv in _mspHelper.Application.ActiveProject.Views)
                {
                    if (!tv.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = tv.Name,
                            Type = SanitizerProjectItemType.View
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Table tt in proj.TaskTables)
                {
                    if (!tt.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = tt.Name,
                            Type = SanitizerProjectItemType.TaskTable
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Table rt in proj.ResourceTables)
                {
                    if (!rt.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = rt.Name,
                            Type = SanitizerProjectItemType.ResourceTable
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Group tg in proj.TaskGroups)
                {
                    if (!tg.BuiltIn())
                    {
                        // Every ampersand is stripped from group names, so a group named "R&D" is
                        // stored as "RD". That stripped name is the one matched against, and later
                        // added to, the group settings lists.
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = tg.Name.Replace("&", string.Empty),
                            Type = SanitizerProjectItemType.TaskGroup
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Group rg in proj.ResourceGroups)
                {
                    if (!rg.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = rg.Name.Replace("&", string.Empty),
                            Type = SanitizerProjectItemType.ResourceGroup
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Filter tf in proj.TaskFilters)
                {
                    if (!tf.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = tf.Name,
                            Type = SanitizerProjectItemType.TaskFilter
                        });
                    }
                }

                foreach (Microsoft.Office.Interop.MSProject.Filter rf in proj.ResourceFilters)
                {
                    if (!rf.BuiltIn())
                    {
                        _allItems.Add(new SanitizerProjectItem()
                        {
                            FullName = rf.Name,
                            Type = SanitizerProjectItemType.ResourceFilter
                        });
                    }
                }

                //Attach Macros
                proj.Macros().ForEach((m) =>
                {
                    // Each macro name returned by proj.Macros() becomes one item. As with the two
                    // property lists below, no built-in filter is applied here.
                    _allItems.Add(new SanitizerProjectItem()
                    {
                        FullName = m,
                        Type = SanitizerProjectItemType.Macro
                    });
                });

                //Attach Summary Properties
                proj.SummaryPropertyNames().ForEach((p) =>
                {
                    _allItems.Add(new SanitizerProjectItem()
                    {
                        FullName = p,
                        Type = SanitizerProjectItemType.SummaryProperty
                    });
                });


                //Attach Custom Properties
                proj.UnlinkedCustomPropertyNames().ForEach((p) =>
                {
                    // Only custom properties reported as unlinked are offered, and each is
                    // identified by name alone.
                    _allItems.Add(new SanitizerProjectItem()
                    {
                        FullName = p,
                        Type = SanitizerProjectItemType.CustomProperty
                    });
                });
            }
        }

        /// <summary>
        /// The type is set first because ChangeItemsLists reads ProjectItemType to pick the slice,
        /// the settings list and the delete-all flag.
        /// </summary>
        private void ChangeProjectItemType(SanitizerProjectItemType type)
        {
            ProjectItemType = type;
            ChangeItemsLists();

        }

        /// <summary>
        /// Rebuilds both lists for ProjectItemType from _allItems and the settings. Example: the
        /// project views are A, B and C, and ViewsToSanitize holds B and X. The clear list becomes
        /// [B], and the keep list becomes [A, C]. X is shown in neither list and remains in the
        /// settings untouched.
        /// </summary>
        private void ChangeItemsLists()
        {
            var sourceProjectItems = new List<SanitizerProjectItem>();
            var destProjectItems = new List<SanitizerProjectItem>();
            // Stays false for SummaryProperty, the one branch that reads no delete-all flag.
            var deleteAll = false;
            switch (ProjectItemType)
            {
                case SanitizerProjectItemType.View:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.View).ToList();
                    // Matching is by exact FullName against the settings list, so a name that
                    // differs only in spelling or ampersands does not count as marked.
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.ViewsToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Views";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllViews;
                    break;
                case SanitizerProjectItemType.TaskTable:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.TaskTable).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.TaskTablesToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Task Tables";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllTaskTables;
                    break;
                case SanitizerProjectItemType.ResourceTable:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.ResourceTable).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.ResourceTablesToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Resource Tables";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllResourceTables;
                    break;
                case SanitizerProjectItemType.TaskFilter:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.TaskFilter).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.TaskFiltersToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Task Filters";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllTaskFilters;
                    break;
                case SanitizerProjectItemType.ResourceFilter:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.ResourceFilter).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.ResourceFiltersToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Resource Filters";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllResourceFilters;
                    break;
                case SanitizerProjectItemType.TaskGroup:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.TaskGroup).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.TaskGroupsToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Task Groups";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllTaskGroups;
                    break;
                case SanitizerProjectItemType.ResourceGroup:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.ResourceGroup).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.ResourceGroupsToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Resource Groups";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllResourceGroups;
                    break;
                case SanitizerProjectItemType.Macro:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.Macro).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.MacrosToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Macros";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllMacros;
                    break;
                case SanitizerProjectItemType.SummaryProperty:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.SummaryProperty).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.SummaryPropertiesToSanitize.Contains(i.FullName)).ToList();
                    break;
                case SanitizerProjectItemType.CustomProperty:
                    sourceProjectItems = _allItems.Where(i => i.Type == SanitizerProjectItemType.CustomProperty).ToList();
                    destProjectItems = sourceProjectItems.Where(i => _scheduleSanitizer.SanitizerSettings.CustomPropertiesToSanitize.Contains(i.FullName)).ToList();
                    DeleteAllLabel = "Delete All Custom Properties";
                    deleteAll = _scheduleSanitizer.SanitizerSettings.DeleteAllCustomProperties;
                    break;
            }

            // Removes the marked names from the source slice, so no item appears in both lists.
            // The comparison is by name, so duplicates of a marked name are dropped as well.
            var itemsToClearNames = destProjectItems.Select((f) => f.FullName).ToList();
            sourceProjectItems = sourceProjectItems.Where((f) => !itemsToClearNames.Contains(f.FullName)).ToList();

            ItemsToSave = new ObservableCollection<SanitizerProjectItem>(sourceProjectItems);
            ItemsToClear = new ObservableCollection<SanitizerProjectItem>(destProjectItems);
            // Assigning a changed value goes through the DeleteAll property and reaches the
            // PropertyChanged handler, which does the settings update and the move-all.
            if (DeleteAll != deleteAll)
            {
                DeleteAll = deleteAll;
            }
            else if (deleteAll)
            {
                // When the flag was already true, the value is unchanged and the handler path is
                // not relied on. The update is called directly so the items of the newly selected
                // type still all move to the clear list.
                UpdateDeleteAllInSanitizerSettings();
            }

        }

        /// <summary>
        /// Writes DeleteAll to the flag of the current type. SummaryProperty has no case, so for
        /// that type no flag is written, but a true DeleteAll still moves every item.
        /// </summary>
        private void UpdateDeleteAllInSanitizerSettings()
        {
            switch (ProjectItemType)
            {
                case SanitizerProjectItemType.View:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllViews = DeleteAll;
                    break;
                case SanitizerProjectItemType.TaskTable:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllTaskTables = DeleteAll;
                    break;
                case SanitizerProjectItemType.ResourceTable:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllResourceTables = DeleteAll;
                    break;
                case SanitizerProjectItemType.TaskGroup:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllTaskGroups = DeleteAll;
                    break;
                case SanitizerProjectItemType.ResourceGroup:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllResourceGroups = DeleteAll;
                    break;
                case SanitizerProjectItemType.TaskFilter:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllTaskFilters = DeleteAll;
                    break;
                case SanitizerProjectItemType.ResourceFilter:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllResourceFilters = DeleteAll;
                    break;
                case SanitizerProjectItemType.Macro:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllMacros = DeleteAll;
                    break;
                case SanitizerProjectItemType.CustomProperty:
                    _scheduleSanitizer.SanitizerSettings.DeleteAllCustomProperties = DeleteAll;
                    break;
            }
            // Turning the flag on moves everything. Turning it off moves nothing back; items stay
            // in the clear list until removed by the commands.
            if (DeleteAll)
            {
                ExecuteAddAllToFieldsToClearCommand();
            }
        }



        /// <summary>
        /// Reload then rebuild: the rebuild filters the freshly loaded _allItems against settings
        /// that are not reset, so names marked earlier show as marked again if the new project has
        /// them.
        /// </summary>
        private void RefreshProjectItems()
        {
            LoadAllItemsCollection();
            ChangeItemsLists();
        }
        #endregion

        #region Commands

        private DelegateCommand<object> _addToFieldsToClearCommand;
        public DelegateCommand<object> AddToFieldsToClearCommand
        {
            get
            {
                // The command is created on first access and the same instance is returned
                // afterwards.
                return _addToFieldsToClearCommand ?? (_addToFieldsToClearCommand = new DelegateCommand<object>(ExecuteAddToFieldsToClearCommand, CanExecuteAddToFieldsToClearCommand));
            }
        }

        /// <summary>
        /// Moves the items passed in, such as a list's selected items, from the keep list to the
        /// clear list and adds each name to the settings list for the item's own Type.
        /// </summary>
        private void ExecuteAddToFieldsToClearCommand(object parameter)
        {
            // Any parameter that is not an IList is ignored. Cast throws InvalidCastException when
            // the list holds something other than SanitizerProjectItem.
            if (!(parameter is IList itemsToClear))
            {
                return;
            }

            var destItems = itemsToClear.Cast<SanitizerProjectItem>();
            // ToList copies the items first, so removing them from ItemsToSave does not disturb
            // the enumeration even when the parameter is a selection tied to that collection.
            destItems?.ToList().ForEach((x) =>
            {
                ItemsToClear.Add(x);
                AddProjectItemToSanitizer(x);
                ItemsToSave.Remove(x);
            });
        }
        /// <summary>
        /// Always executable; an empty or wrong parameter is handled by the execute method itself.
        /// </summary>
        private bool CanExecuteAddToFieldsToClearCommand(object parameter)
        {
            return true;
        }

        private DelegateCommand _addAllToFieldsToClearCommand;
        public DelegateCommand AddAllToFieldsToClearCommand
        {
            get
            {
                return _addAllToFieldsToClearCommand ?? (_addAllToFieldsToClearCommand = new DelegateCommand(ExecuteAddAllToFieldsToClearCommand, CanExecuteAddAllToFieldsToClearCommand));
            }
        }

        /// <summary>
        /// Moves every keep item to the clear list and then passes each item now in the clear list
        /// to AddProjectItemToSanitizer. That includes items that were already there, whose names
        /// are passed again.
        /// </summary>
        private void ExecuteAddAllToFieldsToClearCommand()
        {
            ItemsToClear.AddRange(ItemsToSave);
            foreach (var item in ItemsToClear)
            {
                AddProjectItemToSanitizer(item);
            }

            // Cleared only after AddRange, because ItemsToSave is the source of the copy; clearing
            // it first would move nothing.
            ItemsToSave.Clear();
        }

        private bool CanExecuteAddAllToFieldsToClearCommand()
        {
            return true;
        }

        private DelegateCommand<object> _removeFromFieldsToClearCommand;
        public DelegateCommand<object> RemoveFromFieldsToClearCommand
        {
            get
            {
                return _removeFromFieldsToClearCommand ?? (_removeFromFieldsToClearCommand = new DelegateCommand<object>(ExecuteRemoveFromFieldsToClearCommand, CanExecuteRemoveFromFieldsToClearCommand));
            }
        }

        /// <summary>
        /// Mirror of the add command: each passed item goes back to the keep list, its name is
        /// removed from the settings list for its Type, and then it leaves the clear list.
        /// </summary>
        private void ExecuteRemoveFromFieldsToClearCommand(object parameter)
        {
            if (!(parameter is IList itemsToClear))
            {
                return;
            }

            var destItems = itemsToClear.Cast<SanitizerProjectItem>();
            // The copy made by ToList keeps the enumeration intact while ItemsToClear shrinks.
            destItems?.ToList().ForEach((x) =>
            {
                ItemsToSave.Add(x);
                RemoveProjectItemFromSanitizer(x);
                ItemsToClear.Remove(x);
            });
        }
        private bool CanExecuteRemoveFromFieldsToClearCommand(object parameter)
        {
            return true;
        }

        private DelegateCommand _clearFieldsToClearCommand;
        public DelegateCommand ClearFieldsToClearCommand
        {
            get
            {
                return _clearFieldsToClearCommand ?? (_clearFieldsToClearCommand = new DelegateCommand(ExecuteClearFieldsToClearCommand, CanExecuteClearFieldsToClearCommand));
            }
        }

        /// <summary>
        /// Moves the whole clear list back to the keep list and removes each name from the
        /// settings.
        /// </summary>
        private void ExecuteClearFieldsToClearCommand()
        {
            // Added before the loop and the Clear, so ItemsToClear still holds every item both for
            // the copy and for the settings removal.
            ItemsToSave.AddRange(ItemsToClear);
            foreach (var item in ItemsToClear)
            {
                RemoveProjectItemFromSanitizer(item);
            }

            ItemsToClear.Clear();

        }

        private bool CanExecuteClearFieldsToClearCommand()
        {
            return true;
        }

        /// <summary>
        /// Uses the item's own Type, not ProjectItemType, to pick the settings list, so it works
        /// for any item whatever slice is shown. Removal is by FullName.
        /// </summary>
        private void RemoveProjectItemFromSanitizer(SanitizerProjectItem x)
        {
            switch (x.Type)
            {
                case SanitizerProjectItemType.View:
                    _scheduleSanitizer.SanitizerSettings.ViewsToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskTable:
                    _scheduleSanitizer.SanitizerSettings.TaskTablesToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceTable:
                    _scheduleSanitizer.SanitizerSettings.ResourceTablesToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskGroup:
                    _scheduleSanitizer.SanitizerSettings.TaskGroupsToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceGroup:
                    _scheduleSanitizer.SanitizerSettings.ResourceGroupsToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskFilter:
                    _scheduleSanitizer.SanitizerSettings.TaskFiltersToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceFilter:
                    _scheduleSanitizer.SanitizerSettings.ResourceFiltersToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.Macro:
                    _scheduleSanitizer.SanitizerSettings.MacrosToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.SummaryProperty:
                    _scheduleSanitizer.SanitizerSettings.SummaryPropertiesToSanitize.Remove(x.FullName);
                    break;
                case SanitizerProjectItemType.CustomProperty:
                    _scheduleSanitizer.SanitizerSettings.CustomPropertiesToSanitize.Remove(x.FullName);
                    break;
            }
        }

        /// <summary>
        /// Adds FullName to the settings list for the item's Type. SanitizerProjectItemType values
        /// with no case here are ignored.
        /// </summary>
        private void AddProjectItemToSanitizer(SanitizerProjectItem x)
        {
            switch (x.Type)
            {
                case SanitizerProjectItemType.View:
                    _scheduleSanitizer.SanitizerSettings.ViewsToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskTable:
                    _scheduleSanitizer.SanitizerSettings.TaskTablesToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceTable:
                    _scheduleSanitizer.SanitizerSettings.ResourceTablesToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskGroup:
                    _scheduleSanitizer.SanitizerSettings.TaskGroupsToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceGroup:
                    _scheduleSanitizer.SanitizerSettings.ResourceGroupsToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.TaskFilter:
                    _scheduleSanitizer.SanitizerSettings.TaskFiltersToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.ResourceFilter:
                    _scheduleSanitizer.SanitizerSettings.ResourceFiltersToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.Macro:
                    _scheduleSanitizer.SanitizerSettings.MacrosToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.SummaryProperty:
                    _scheduleSanitizer.SanitizerSettings.SummaryPropertiesToSanitize.Add(x.FullName);
                    break;
                case SanitizerProjectItemType.CustomProperty:
                    _scheduleSanitizer.SanitizerSettings.CustomPropertiesToSanitize.Add(x.FullName);
                    break;
            }
        }

        #endregion
    }
}
