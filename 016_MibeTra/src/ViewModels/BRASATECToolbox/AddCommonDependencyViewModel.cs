/*
 * Adds a common predecessor or successor to every selected task in the active Microsoft Project
 * plan. The caller passes the direction when opening the dialog, and that direction also sets the
 * title. The user types comma-separated task numbers and chooses whether they are IDs or unique
 * IDs. On execute, the input is validated and each number is resolved to a task. Each task is then
 * handed, with the selection, link type and direction, to the toolbox routine inside its own undo
 * transaction. Window activation rechecks the active project for subprojects, and finding any
 * switches lookup to unique IDs.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Events;
using System;
using System.Linq;
using System.Windows.Forms;

namespace MibeTra.ViewModels.BRASATECToolbox
{
    public partial class AddCommonDependencyViewModel : MSProjectViewModelBase, IDialogAware, IHasEvents, IDisposable
    {
        public AddCommonDependencyViewModel(IMSPHelper mspHelper, IEventAggregator ea) : base(mspHelper)
        {
            _ea = ea;
            Title = "Add Common Dependency";
            SelectedDependencyType = MSPTaskLinkTypeDescriptive.pjFinishToStart;
            SelectedIdentificationMethod = MSPIdentifier.ID;

            CheckForSubprojects();
            HookupEvents();

            // Re-queries CanExecute whenever IsBusy changes, so the command is disabled while a
            // run is in progress.
            AddCommonDependencyCommand.ObservesProperty(() => IsBusy);
            PropertyChanged += AddCommonDependencyViewModel_PropertyChanged;
        }

        

        public bool EventsHookedUp { get; private set; }
        private readonly Prism.Events.IEventAggregator _ea;
        private _EProjectApp2_Event _prjEvents;

        private MSPIdentifier _selectedIdentificationMethod;

        public MSPIdentifier SelectedIdentificationMethod
        {
            get => _selectedIdentificationMethod;
            set => SetProperty(ref _selectedIdentificationMethod, value);
        }

        private MSPTaskLinkTypeDescriptive _selectedDependencyType;

        public MSPTaskLinkTypeDescriptive SelectedDependencyType
        {
            get => _selectedDependencyType;
            set => SetProperty(ref _selectedDependencyType, value);
        }


        private string _dependencyIDs;

        public string DependencyIDs
        {
            get => _dependencyIDs;
            set => SetProperty(ref _dependencyIDs, value);
        }

        private MSPDependencyDirection _dependencyCategory;

        public MSPDependencyDirection DependencyCategory
        {
            get => _dependencyCategory;
            set => SetProperty(ref _dependencyCategory, value);
        }

        private bool _activeProjectHasSubprojects;

        public bool ActiveProjectHasSubprojects
        {
            get => _activeProjectHasSubprojects;
            set => SetProperty(ref _activeProjectHasSubprojects, value);
        }

        private void _prjEvents_WindowActivate(Microsoft.Office.Interop.MSProject.Window activatedWindow)
        {
            CheckForSubprojects();
        }

        /// <summary>
        /// When the active project contains subprojects, the identification method is switched to
        /// UID. With none, only the flag is cleared and the chosen method is left as it was, so an
        /// earlier UID choice stays in place.
        /// </summary>
        public void CheckForSubprojects()
        {
            if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
            {
                ActiveProjectHasSubprojects = true;
                SelectedIdentificationMethod = MSPIdentifier.UID;
            }
            else
            {
                ActiveProjectHasSubprojects = false;
            }

        }

        private void AddCommonDependencyViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "DependencyCategory")
            {
                SetTitleFromDependencyCategory();
            }
        }

        private DelegateCommand _addCommonDependencyCommand;
        public DelegateCommand AddCommonDependencyCommand =>
            _addCommonDependencyCommand ?? (_addCommonDependencyCommand = new DelegateCommand(
                    ExecuteAddCommonDependencyCommand, CanExecuteAddCommonDependencyCommand));


        public event Action<IDialogResult> RequestClose;

        /// <summary>
        /// Example: DependencyIDs "4,7" with Predecessor splits into "4" and "7", and each is
        /// looked up. Each task found gets its own undo entry named "Added Common Predecessors".
        /// Numbers that resolve to no task are skipped without notice, and the success message is
        /// shown either way.
        /// </summary>
        void ExecuteAddCommonDependencyCommand()
        {
            if (InputIsOkay())
            {
                // This runs after input validation, so a bad ID list reports the format error even
                // when nothing is selected.
                if (!_mspHelper.Application.ActiveSelectionHasTasks())
                {
                    MessageBox.Show("No tasks are selected. Please select some tasks and try again",
                        "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                IsBusy = true;
                // Paired with OptimizeEnd below; the two calls bracket the whole loop rather than
                // each link.
                _mspHelper.Optimizer.OptimizeStart(false);

                var depIDs = DependencyIDs.Split(',');

                foreach (var depID in depIDs)
                {
                    // For pieces that passed InputIsOkay this cannot fail, since int.Parse and
                    // int.TryParse use the same default integer rules.
                    var intID = int.Parse(depID);
                    var dTask = GetDependencyTask(intID);

                    if (dTask != null)
                    {
                        // One transaction per dependency task lets the user undo each added link
                        // set separately.
                        _mspHelper.Application.OpenUndoTransaction("Added Common " + DependencyCategory.ToString() + "s");

                        TalteRo.Toolbox.SSIToolbox.AddCommonDependency(_mspHelper.Application.ActiveSelection.Tasks, dTask, (PjTaskLinkType)SelectedDependencyType, DependencyCategory, _ea);
                        _mspHelper.Application.CloseUndoTransaction();
                    }
                }

                MessageBox.Show(DependencyCategory.ToString() + "s have been added!", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                IsBusy = false;
                _mspHelper.Optimizer.OptimizeEnd();
            }
            else
            {
                MessageBox.Show("The ID value(s) entered are not valid. Please try again.", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Resolves the number through the Tasks indexer for ID or the UniqueID indexer for UID, as
        /// SelectedIdentificationMethod says. Any exception from the lookup, such as one for a
        /// number with no matching task, is swallowed and null is returned, which the caller treats
        /// as a skip.
        /// </summary>
        private Task GetDependencyTask(int depID)
        {
            Task dTask = null;

            try
            {
                if (SelectedIdentificationMethod == MSPIdentifier.ID)
                {
                    dTask = _mspHelper.Application.ActiveProject.Tasks[depID];
                }
                if (SelectedIdentificationMethod == MSPIdentifier.UID)
                {
                    dTask = _mspHelper.Application.ActiveProject.Tasks.UniqueID[depID];
                } 

            }
            catch (Exception)
            {

            }

            return dTask;
        }

        private bool CanExecuteAddCommonDependencyCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Accepts only a non-blank list whose comma-separated pieces all parse as integers. "3,12"
        /// and "3, 12" pass, while "3,,12" and "3;12" fail. Negative numbers pass here and are left
        /// to the lookup.
        /// </summary>
        private bool InputIsOkay()
        {
            if (string.IsNullOrWhiteSpace(DependencyIDs))
            {
                return false;
            }
            else
            {
                var ids = DependencyIDs.Split(',');
                return ids.All(depID => int.TryParse(depID, out _));
            }
        }

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            UnhookEvents();
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // If this value equals the one already held, SetProperty raises no change, so the
            // title is also set explicitly on the next line.
            DependencyCategory = parameters.GetValue<MSPDependencyDirection>("DependencyCategory");
            SetTitleFromDependencyCategory();
        }

        private void SetTitleFromDependencyCategory()
        {
            if (DependencyCategory == MSPDependencyDirection.Predecessor)
                Title = "Add Common Predecessor(s)";

            if (DependencyCategory == MSPDependencyDirection.Successor)
                Title = "Add Common Successor(s)";
        }

        public void Dispose()
        {
            UnhookEvents();
        }
    }
}
