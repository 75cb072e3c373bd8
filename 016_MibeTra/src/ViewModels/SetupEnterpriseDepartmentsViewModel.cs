using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

using Prism.Commands;
using Prism.Services.Dialogs;

using MSProjectUtilities;

using MibeTra.Models;

namespace MibeTra.ViewModels
{
    public class SetupEnterpriseDepartmentsViewModel : MSProjectViewModelBase, IDialogAware
    {
        #region IDialogAware Implementation

        public event Action<IDialogResult> RequestClose;

        #endregion IDialogAware Implementation

        #region Private Fields

        private ObservableCollection<EnterpriseDepartment> _enterpriseDepartments;
        private bool _canSave;

        #endregion Private Fields

        #region Public Properties

        public ObservableCollection<EnterpriseDepartment> EnterpriseDepartments
        {
            get => _enterpriseDepartments;
            set => SetProperty(ref _enterpriseDepartments, value);
        }

        public bool CanSave
        {
            get => _canSave;
            set => SetProperty(ref _canSave, value);
        }

        #endregion Public Properties

        #region Constructor

        /// <summary>
        /// The handler is attached before the saved departments are loaded, so each Add updates
        /// CanSave. With no saved fields the list stays empty and saving stays disabled. Distinct
        /// lists a department shared by several enterprise fields only once.
        /// </summary>
        public SetupEnterpriseDepartmentsViewModel(IMSPHelper mspHelper) : base(mspHelper)
        {
            // Set the view model variables to default values
            _enterpriseDepartments = new ObservableCollection<EnterpriseDepartment>();

            // Set the title for the Setup Dialog
            this.Title = "Setup Enterprise Departments";

            // Save Departments Command Observes Property of CanSave
            SaveDepartmentsCommand.ObservesProperty(() => CanSave);

            // Update CanSave when an EnterpriseDepartment is added to or removed from the EnterpriseDepartments collection
            EnterpriseDepartments.CollectionChanged += this.EnterpriseDepartments_CollectionChanged;

            // Load the currently saved Enterprise Departments from the Enterprise Fields in the MSProject
            mspHelper.ProjectServer.GetSavedEnterpriseFields()
                .Select(ef => ef.Department).Distinct().ToList().ForEach(ed => EnterpriseDepartments.Add(new EnterpriseDepartment() { Name = ed }));
        }

        #endregion Constructor

        #region Events

        /// <summary>
        /// Runs on every add, remove or reset of the list, so CanSave is true exactly while at
        /// least one department is listed.
        /// </summary>
        private void EnterpriseDepartments_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // When the EnterpriseDepartments collection is modified check to see if it has any items and 
            // if it does then enable the SaveDepartmentscCommand by setting CanSave to true.
            this.CanSave = EnterpriseDepartments.Any();
        }

        #endregion Events

        #region SaveDepartmentsCommand Handlers

        DelegateCommand _saveDepartmentsCommand;
        /// <summary>
        /// Created on first access. The constructor's ObservesProperty call creates it early, so
        /// CanExecuteChanged fires whenever CanSave changes.
        /// </summary>
        public DelegateCommand SaveDepartmentsCommand =>
            _saveDepartmentsCommand ?? (_saveDepartmentsCommand = new DelegateCommand(ExecuteSaveDepartmentsCommand, CanExecuteSaveDepartmentsCommand));

        /// <summary>
        /// Names are gathered in list order, duplicates included. The dialog is then closed with a
        /// DialogResult built without parameters.
        /// </summary>
        void ExecuteSaveDepartmentsCommand()
        {
            List<string> modifiedEnterpriseDepartments = new List<string>();

            foreach (EnterpriseDepartment ed in EnterpriseDepartments)
            {
                modifiedEnterpriseDepartments.Add(ed.Name);
            }

            // Close the dialog 
            DialogResult dialogResult = new DialogResult();

            RequestClose.Invoke(dialogResult);
        }

        /// <summary>
        /// Mirrors CanSave, which is kept current by the collection handler.
        /// </summary>
        bool CanExecuteSaveDepartmentsCommand()
        {
            return CanSave;
        }

        #endregion SaveDepartmentsCommand Handlers

        #region CanCloseDialog

        /// <summary>
        /// Closing is never blocked, so the window's close button can always dismiss the dialog
        /// without saving.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        #endregion CanCloseDialog

        #region OnDialogClosed

        public void OnDialogClosed()
        {

        }

        #endregion OnDialogClosed

        #region OnDialogOpened

        /// <summary>
        /// No dialog parameters are read, because the departments come from the server in the
        /// constructor.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {

        }

        #endregion OnDialogOpened
    }
}
