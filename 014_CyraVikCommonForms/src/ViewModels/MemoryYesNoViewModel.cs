/*
 * Backs a yes/no question dialog with a remember-my-choice flag. The view calls
 * ReturnResultCommand with a boolean, which closes the dialog with Yes or No and stores
 * RememberChoice under "RememberChoice". CanCloseDialog reports false until an answer has been
 * sent.
 */
using Prism.Commands;
using Prism.Services.Dialogs;
using System;

namespace CyraVik.Common.Forms.ViewModels
{
    public class MemoryYesNoViewModel : CommonViewModelBase, IDialogAware
    {
        private string _question;
        private bool _rememberChoice;
        DelegateCommand<object> _returnResultCommand;
        bool _canClose;

        public MemoryYesNoViewModel()
        {
            _canClose = false;
        }

        public DelegateCommand<object> ReturnResultCommand => _returnResultCommand ?? (_returnResultCommand = new DelegateCommand<object>(ExecuteReturnResultCommand));

        /// <summary>
        /// The parameter must be a boxed bool: any other type throws InvalidCastException, and null
        /// throws NullReferenceException on unboxing.
        /// </summary>
        void ExecuteReturnResultCommand(object parameter)
        {
            var answer = (bool)parameter;
            SendResult(answer);
        }

        void SendResult(bool answer)
        {
            ButtonResult dr;
            if (answer)
            {
                dr = ButtonResult.Yes;
            }
            else
            {
                dr = ButtonResult.No;
            }

            var result = new DialogResult(dr);
            result.Parameters.Add(nameof(RememberChoice), RememberChoice);

            // Set before RequestClose so that CanCloseDialog already returns true when the close
            // is requested on the next line.
            _canClose = true;
            RequestClose(result);
        }

        #region Public Properties
        public string Question
        {
            get { return _question; }
            set { SetProperty(ref _question, value); }
        }

        public bool RememberChoice
        {
            get { return _rememberChoice; }
            set { SetProperty(ref _rememberChoice, value); }
        }

        public bool CanCloseDialog()
        {
            return _canClose;
        }

        public void OnDialogClosed()
        {
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            this.Title = parameters.GetValue<string>("Title");
            this.Question = parameters.GetValue<string>("Question");
        }

        public event Action<IDialogResult> RequestClose;
        #endregion
    }
}
