/*
 * Presents task type definitions for editing in a dialog and hands them back on accept. Opening
 * wraps each supplied definition in an editable detailed form. Accepting converts each one back
 * and adds it to the result parameters under its task type, while the close command sends a null
 * result.
 */
using MSProjectUtilities.Tasks;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.ViewModels;
using MibeTra.Models;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;


namespace MibeTra.ViewModels
{
    public class TaskTypeDefinitionsViewModel : CommonViewModelBase, IDialogAware
    {
        public TaskTypeDefinitionsViewModel()
        {
            Title = "Setup Task Type Definitions";
        }

        public event Action<IDialogResult> RequestClose;

        ObservableCollection<DetailedMSPTaskTypeDefinition> taskTypeDefinitions;
        public ObservableCollection<DetailedMSPTaskTypeDefinition> TaskTypeDefinitions
        {
            get { return taskTypeDefinitions; }
            set { SetProperty(ref taskTypeDefinitions, value); }
        }

        private DelegateCommand acceptDefinitionsCommand;
        public DelegateCommand AcceptDefinitionsCommand =>
            acceptDefinitionsCommand ?? (acceptDefinitionsCommand = new DelegateCommand(ExecuteAcceptDefinitionsCommand));

        void ExecuteAcceptDefinitionsCommand()
        {
            // No button result is given here, so the caller reads the accepted definitions from
            // the parameters, keyed by TaskType.
            IDialogResult result = new DialogResult();

            foreach (var def in TaskTypeDefinitions)
            {
                result.Parameters.Add(def.TaskType, def.ToMSPTaskTypeDefinition());
            }

            RequestClose(result);
        }

        DelegateCommand closeCommand;
        public DelegateCommand CloseCommand =>
            closeCommand ?? (closeCommand = new DelegateCommand(ExecuteCloseCommand));

        void ExecuteCloseCommand()
        {
            RequestClose(null);
        }

        #region IDialogAware Members

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // The "TaskTypeDefinitions" parameter must not be null, or Select throws. The
            // ObservableCollection constructor enumerates the lazy Select once, so each conversion
            // runs a single time, at open.
            IEnumerable<IMSPTaskTypeDefinition> taskTypeDefinitions = parameters.GetValue<IEnumerable<IMSPTaskTypeDefinition>>("TaskTypeDefinitions");

            IEnumerable<DetailedMSPTaskTypeDefinition> ttdef = taskTypeDefinitions.Select(def => DetailedMSPTaskTypeDefinition.FromMSPTaskTypeDefinition(def));
      

            TaskTypeDefinitions = new ObservableCollection<DetailedMSPTaskTypeDefinition>(ttdef);
        }

        #endregion
    }
}
