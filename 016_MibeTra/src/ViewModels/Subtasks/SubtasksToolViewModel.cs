/*
 * Tracks which Microsoft Project task is selected and exposes it, along with its subtask list and
 * count, as bindable properties for a task pane. Initialize loads the current selection and hooks
 * events, but only when a project is open. After that, each window selection change reloads the
 * state, and each project change refreshes the held task's properties. The selected task is kept
 * in a one-item collection so the view can bind to it like a list, and Dispose calls UnhookEvents.
 */
#region Usings
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;

using MSProjectUtilities;

using Prism.Events;
using Prism.Regions;

using CyraVik.Common.Forms;
using CyraVik.Common.EPPlusExcelUtilities;

using MibeTra.Models;

using TalteRo.Subtasks;

using System;
using System.Collections.ObjectModel;
using System.Linq;
#endregion
namespace MibeTra.ViewModels.Subtasks {
    public partial class SubtasksToolViewModel : MSPExcelExportingViewModel, ITaskPaneViewModel, IDisposable {
        #region Events
        public event EventHandler CloseRequested;
        #endregion

        #region Observable Collections
        /// <summary>
        /// This will ALWAYS contain 0 or 1 SelectedSubtasksToolTask objects
        /// </summary>
        ObservableCollection<SelectedSubtasksToolTask> _activelySelectedTaskOC;
        public ObservableCollection<SelectedSubtasksToolTask> ActivelySelectedTaskOC {
            get { return _activelySelectedTaskOC; }
            set { SetProperty(ref _activelySelectedTaskOC, value); }
        }
        /// <summary>
        /// This will ALWAYS contain 0 or more SSISubtask objects
        /// </summary>
        ObservableCollection<SSISubtask> _activelySelectedTaskSubtasks;
        public ObservableCollection<SSISubtask> ActivelySelectedTaskSubtasks {
            get { return _activelySelectedTaskSubtasks; }
            set { SetProperty(ref _activelySelectedTaskSubtasks, value); }
        }
        SSISubtask _selectedSubtask;
        public SSISubtask SelectedSubtask {
            get { return _selectedSubtask; }
            set { SetProperty(ref _selectedSubtask, value); }
        }
        #endregion

        #region Primitives
        int _activelySelectedTaskSubtasksCount;
        public int ActivelySelectedTaskSubtasksCount {
            get { return _activelySelectedTaskSubtasksCount; }
            set { SetProperty(ref _activelySelectedTaskSubtasksCount, value); }
        }
        #endregion

        #region Constructors 
        /// <summary>
        /// Constructor for the view model.
        /// </summary>
        /// <param name="mspHelper">An instance of <see cref="IMSPHelper"/></param>
        /// <param name="xlHelper">An instance of <see cref="ISSIExcelHelper"/></param>
        public SubtasksToolViewModel(IMSPHelper mspHelper, ISSIExcelHelper xlHelper, IEventAggregator ea) : base(mspHelper, xlHelper) {
            // Both collections start empty rather than null, so later Clear calls and the Count
            // read work even before the first load.
            _activelySelectedTaskOC = new ObservableCollection<SelectedSubtasksToolTask>();
            _activelySelectedTaskSubtasks = new ObservableCollection<SSISubtask>();
            _ea = ea;
        }
        #endregion
        #region Methods
        public void Initialize() {
            // With no open project, nothing is loaded and no events are hooked, so the pane stays
            // empty until Initialize is called again.
            if(_mspHelper.Application.ActiveProject == null) {
                return;
            }
            LoadObservableCollections();
            HookupEvents();
        }
        void OnCloseRequested() => CloseRequested?.Invoke(this, EventArgs.Empty);

        /// <summary>
        /// A project change does not reload the selection. It only refreshes the held task wrapper,
        /// and does nothing when no task is held.
        /// </summary>
        void _activePrj_Change(Project pj) {
            var __matchedTool = ActivelySelectedTaskOC?.FirstOrDefault();
            if (__matchedTool is null) {
                return;
            }
           
            __matchedTool.RefreshProperties();
        }
        void Application_WindowSelectionChange(Window Window, Selection sel, object selType) {
            LoadObservableCollections();
            
        }
        void LoadObservableCollections() {
            bool __activeTaskIsValid = false;
            Task __selectedTask = null;
            // Any failure here is treated as having no valid task: a null selection, no tasks in
            // it, or a null task whose UniqueID read throws.
            try {
                // Project's selection collections are 1-based, so index 1 is the first selected
                // task.
                __selectedTask = _mspHelper.Application.ActiveSelection?.Tasks[1];
                int __uids = __selectedTask.UniqueID;
                __activeTaskIsValid = true;
            } catch (Exception) {
                __activeTaskIsValid = false;
            }
            if (!__activeTaskIsValid) {
                ClearObservableCollections();
                return;
            }
            // Skips rebuilding when the same task is selected again. The held wrapper's ID is
            // compared as text, so task UniqueID 42 matches a held "42" and nothing changes.
            if(__selectedTask.UniqueID.ToString() == (ActivelySelectedTaskOC?.FirstOrDefault())?.UniqueID) {
                return;
            }
            SetActivelySelectedTask(__selectedTask);
            GetTaskSubtasks(__selectedTask.UniqueID);
            // The count is copied after the subtasks are loaded, so a binding to it agrees with
            // the list.
            ActivelySelectedTaskSubtasksCount = ActivelySelectedTaskSubtasks.Count;
        }
        void GetTaskSubtasks(int uniqueID) {
            
        }
        void SetActivelySelectedTask(Task t) {
            SelectedSubtasksToolTask __t = SelectedSubtasksToolTask.fromTask(t);
            // Replacing the whole collection through the setter raises a property change and
            // leaves exactly this one task in it.
            ActivelySelectedTaskOC = new ObservableCollection<SelectedSubtasksToolTask>() { __t };
        }
        void ClearObservableCollections() {
            // Clears in place, so the existing collection instances and their bindings are kept.
            ActivelySelectedTaskOC.Clear();
            ActivelySelectedTaskSubtasks.Clear();
        }

        public void Dispose() => UnhookEvents();
        #endregion

    }
}
