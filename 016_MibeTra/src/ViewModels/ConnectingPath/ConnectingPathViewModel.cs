/*
 * Lets the user pick two tasks of the active Microsoft Project project, by typed Unique ID or from
 * the current selection, and runs a connecting-path analysis between them. Each change to a task
 * model's UniqueID looks up the task, fills in its name and project or an error text, and moves a
 * guidance highlight between three button flags. The first flag asks for the first task, the
 * second for the second task, and the third for the run. CanConnectingPathBeRan is rechecked after
 * every task-model change, and activating a window clears both picks. The run validates both IDs,
 * wraps the analysis in the helper's optimizer start and end calls, and publishes the resulting
 * path.
 */
using MSProjectUtilities;
using Prism.Services.Dialogs;
using Prism.Commands;
using Prism.Events;
using CyraVik.Common;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using MibeTra.Events;
using MibeTra.Models;
using System.ComponentModel;
using System.Windows.Forms;
using MSP = Microsoft.Office.Interop.MSProject;


namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathViewModel : DependencyAnalysis.DependencyPathToolViewModelBase<ConnectingPathSettings>
    {
        public ConnectingTaskModel Task1Info
        {
            get { return _task1Info; }
            set { SetProperty(ref _task1Info, value); }
        }
        public ConnectingTaskModel Task2Info
        {
            get { return _task2Info; }
            set { SetProperty(ref _task2Info, value); }
        }

        public bool ActiveProjectIsLinkedMasterProject
        {
            get { return _activeProjectIsLinkedMasterProject; }
            set { SetProperty(ref _activeProjectIsLinkedMasterProject, value); }
        }

        public bool AnimateButton1
        {
            get { return _animateButton1; }
            set { SetProperty(ref _animateButton1, value); }
        }
        public bool AnimateButton2
        {
            get { return _animateButton2; }
            set { SetProperty(ref _animateButton2, value); }
        }
        public bool AnimateButton3
        {
            get { return _animateButton3; }
            set { SetProperty(ref _animateButton3, value); }
        }

        public bool CanConnectingPathBeRan
        {
            get { return _canConnectingPathBeRan; }
            set { SetProperty(ref _canConnectingPathBeRan, value); }
        }

        /// <summary>
        /// On window activation both picks are cleared, and the highlight returns to the first
        /// button. Handlers are detached around Clear so that emptying the models does not trigger
        /// lookups and error texts.
        /// </summary>
        protected override void _prjEvents_WindowActivate(MSP.Window activatedWindow)
        {
            base._prjEvents_WindowActivate(activatedWindow);
            Task1Info.PropertyChanged -= TaskInfo_PropertyChanged;
            Task2Info.PropertyChanged -= TaskInfo_PropertyChanged;
            Task1Info.Clear();
            Task2Info.Clear();
            Task1Info.PropertyChanged += TaskInfo_PropertyChanged;
            Task2Info.PropertyChanged += TaskInfo_PropertyChanged;
            AnimateButton1 = true;
            AnimateButton2 = false;
            AnimateButton3 = false;
        }

        /// <summary>
        /// Only a UniqueID change triggers a lookup, but every property change rechecks whether the
        /// path can be run.
        /// </summary>
        private void TaskInfo_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(ConnectingTaskModel.UniqueID))
            {
                SetTaskInfo(sender as ConnectingTaskModel);
            }

            SetCanConnectingPathBeRan();
        }

        /// <summary>
        /// Resolves the typed ID in one of three cases. A value that is not an integer (null,
        /// empty, or text such as "12a") gives the invalid-ID text, and an integer with no task in
        /// the active project gives the not-found text. A found task fills Name and Project. Each
        /// case then updates the button highlight.
        /// </summary>
        private void SetTaskInfo(ConnectingTaskModel ctm)
        {
            bool validUid = int.TryParse(ctm.UniqueID, out int uid);

            if (!validUid)
            {
                ctm.Name = "Unique ID entered is not valid";
                ctm.Project = string.Empty;
                AnimateButtons(ctm, false);
                return;
            }

            MSP.Task tsk = TryGetTask(uid);
            if (tsk != null)
            {
                ctm.Name = tsk.Name;
                ctm.Project = tsk.Project;
                AnimateButtons(ctm, true);
            }
            else
            {
                ctm.Name = "The Unique ID entered does not exist in this project";
                ctm.Project = string.Empty;
                AnimateButtons(ctm, false);
            }
        }

        /// <summary>
        /// The Tasks.UniqueID indexer throws COMException for a Unique ID that is not in the active project; here
        /// that becomes null so callers can branch on it.
        /// </summary>
        private MSP.Task TryGetTask(int uniqueId)
        {
            try
            {
                return _activePrj.Tasks.UniqueID[uniqueId];
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                return null;
            }
        }

        /// <summary>
        /// Clears all three highlights and sets at most one, based on which model changed and
        /// whether the other model resolves. If task 1 is invalid, button 1 is highlighted; if it
        /// is valid, button 2 is highlighted until task 2 resolves, and then button 3. For task 2,
        /// an unresolved task 1 sends the highlight back to button 1; otherwise an invalid task 2
        /// highlights button 2 and a valid one highlights button 3. A model that is neither of the
        /// current instances leaves all three off.
        /// </summary>
        private void AnimateButtons(ConnectingTaskModel ctm, bool validInput)
        {
            AnimateButton1 = false;
            AnimateButton2 = false;
            AnimateButton3 = false;

            if (ctm == Task1Info)
            {
                if (!validInput)
                {
                    AnimateButton1 = true;
                }
                else
                {
                    bool validUid2 = int.TryParse(Task2Info?.UniqueID, out int uid2);
                    // An unparseable ID is passed as -1, so both cases go through the same lookup
                    // and null check.
                    MSP.Task task2 = TryGetTask(validUid2 ? uid2 : -1);
                    if (task2 == null)
                    {
                        AnimateButton2 = true;
                    }
                    else
                    {
                        AnimateButton3 = true;
                    }
                }
            }
            else if (ctm == Task2Info)
            {
                bool validUid1 = int.TryParse(Task1Info?.UniqueID, out int uid1);
                MSP.Task task1 = TryGetTask(validUid1 ? uid1 : -1);
                if (task1 != null)
                {
                    if (!validInput)
                    {
                        AnimateButton2 = true;
                    }
                    else
                    {
                        AnimateButton3 = true;
                    }
                }
                else
                {
                    AnimateButton1 = true;
                }
            }
        }

        /// <summary>
        /// Both IDs are parsed and looked up before IsBusy and the optimizer are switched on, so
        /// the early returns leave nothing to undo.
        /// </summary>
        protected override void ExecuteRunPathAnalysisCommand()
        {
            bool validUid1 = int.TryParse(Task1Info.UniqueID, out int uid1); // UID = Unique idenfier number
            bool validUid2 = int.TryParse(Task2Info.UniqueID, out int uid2);

            if (!validUid1 || !validUid2)
            {
                MessageBox.Show("One or both of the Unique IDs entered are not valid. Please fix and try again", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            MSP.Project currentPrj = _mspHelper.Application.ActiveProject;

            MSP.Task currentTask1, currentTask2;
            // The UniqueID indexer throws COMException for an ID that is missing from the active
            // project; it is reported here instead of reaching the analysis.
            try
            {
                currentTask1 = currentPrj.Tasks.UniqueID[uid1];
                currentTask2 = currentPrj.Tasks.UniqueID[uid2];
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                MessageBox.Show("One or both of the Unique IDs entered are not valid tasks in the active project. Please fix and try again", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            IsBusy = true;
            _mspHelper.Optimizer.OptimizeStart(true);
            // Every exception is caught inside this block, so the OptimizeEnd call, the IsBusy
            // reset and the highlight reset after it run on each path. A null result means no
            // chain links the two tasks.
            try
            {
                TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath cp = _cpc.GetConnectingPath2(currentPrj, currentTask1, currentTask2);

                if (cp == null)
                {
                    MessageBox.Show("The two activities selected are not connected to each other through any chain. Try using different activities.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    _cpc.ShowConnectingPath(cp);
                    if (cp.HasNegativeDrivingSlack)
                    {
                        DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
                    }

                    // Published only when a path was found, and carries the path object to
                    // subscribers.
                    _ea.GetEvent<ConnectingPathRanEvent>().Publish(cp);
                }
            }
            catch (ConnectingPathSameStartAndEndPointException ex)
            {
                MessageBox.Show(ex.Message, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            catch (System.Exception ex)
            {
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;
            // Clears the run highlight after every run, whatever its outcome.
            AnimateButton3 = false;
        }

        #region Set Task Command
        public DelegateCommand<string> SetTaskCommand => _setTaskCommand ?? (_setTaskCommand = new DelegateCommand<string>(ExecuteSetTaskCommand, CanExecuteSetTaskCommand));

        /// <summary>
        /// Does nothing when the selection has no tasks. Parameter "1" or "2" chooses which model
        /// is replaced with the first task of the active selection (Tasks is 1-based); any other
        /// value replaces nothing but still rechecks CanConnectingPathBeRan. The old model is
        /// detached before replacement so it stops feeding this view model, and the new one is
        /// attached. AnimateButtons is passed true because a selected task already exists.
        /// </summary>
        private void ExecuteSetTaskCommand(string parameter)
        {
            if (!MSPApplicationExtension.ActiveSelectionHasTasks(_mspHelper.Application))
            {
                return;
            }

            if (parameter == 1.ToString())
            {
                Task1Info.PropertyChanged -= TaskInfo_PropertyChanged;
                Task1Info = ConnectingTaskModel.FromTask(_mspHelper.Application.ActiveSelection.Tasks[1] as MSP.Task, _mspHelper.MultiProject);
                Task1Info.PropertyChanged += TaskInfo_PropertyChanged;
                AnimateButtons(Task1Info, true);
            }
            if (parameter == 2.ToString())
            {
                Task2Info.PropertyChanged -= TaskInfo_PropertyChanged;
                Task2Info = ConnectingTaskModel.FromTask(_mspHelper.Application.ActiveSelection.Tasks[1] as MSP.Task, _mspHelper.MultiProject);
                Task2Info.PropertyChanged += TaskInfo_PropertyChanged;
                AnimateButtons(Task2Info, true);
            }

            SetCanConnectingPathBeRan();
        }

        private bool CanExecuteSetTaskCommand(string parameter)
        {
            // Picking from the selection is blocked while a run has IsBusy set.
            return !IsBusy;
        }

        /// <summary>
        /// Any failure counts as not runnable, whether from int.Parse on a null or non-numeric ID
        /// or from the indexer on a missing task. Reaching the assignment means both IDs resolved
        /// in the active project.
        /// </summary>
        private void SetCanConnectingPathBeRan()
        {
            try
            {
                MSP.Task tsk = _mspHelper.Application.ActiveProject.Tasks.UniqueID[int.Parse(Task1Info.UniqueID)];
                MSP.Task tsk2 = _mspHelper.Application.ActiveProject.Tasks.UniqueID[int.Parse(Task2Info.UniqueID)];

                CanConnectingPathBeRan = true;
            }
            catch (System.Exception)
            {
                CanConnectingPathBeRan = false;
            }
        }
        #endregion

        #region IDialogAware
        public override void OnDialogOpened(IDialogParameters parameters)
        {
            // A project with subprojects is flagged as a linked master project. The first-button
            // highlight is set before the base opening logic runs.
            ActiveProjectIsLinkedMasterProject = _mspHelper.Application.ActiveProject.Subprojects.Count > 0;
            AnimateButton1 = true;
            base.OnDialogOpened(parameters);
        }
        #endregion

        #region Event/EventHandler Hooks and Unhooks
        /// <summary>
        /// Returns early when EventsHookedUp is already true, so a repeated call adds no second
        /// pair of handlers; UnhookEvents mirrors this check.
        /// </summary>
        public override void HookupEvents()
        {
            if (EventsHookedUp == true)
            {
                return;
            }
            Task1Info.PropertyChanged += TaskInfo_PropertyChanged;
            Task2Info.PropertyChanged += TaskInfo_PropertyChanged;

            base.HookupEvents();
        }

        public override void UnhookEvents()
        {
            if (EventsHookedUp == false)
            {
                return;
            }

            Task1Info.PropertyChanged -= TaskInfo_PropertyChanged;
            Task2Info.PropertyChanged -= TaskInfo_PropertyChanged;

            base.UnhookEvents();
        }
        #endregion
    }
}
