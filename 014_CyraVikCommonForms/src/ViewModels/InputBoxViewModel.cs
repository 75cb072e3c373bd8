/*
 * Backs a text-input dialog. OnDialogOpened takes the title, prompt, initial text, forbidden
 * characters and the blank-input switch from the dialog parameters, then publishes
 * SelectAllTextEvent. OK checks the text against those rules and on failure shows a message box
 * and keeps the dialog open; otherwise it closes with ButtonResult.OK and the text under
 * "UserInput". Cancel closes with ButtonResult.Cancel and no text.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Events;
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DialogResult = Prism.Services.Dialogs.DialogResult;

namespace CyraVik.Common.Forms.ViewModels
{
    public class InputBoxViewModel : CommonViewModelBase, IDialogAware
    {
        private readonly IEventAggregator _ea;
        private bool _allowEmptyInput;
        private char[] _illegalCharacters;
        private string _prompt;
        private string _userInput;
        private bool _enableOKButton;

        public InputBoxViewModel(IEventAggregator ea)
        {
            _ea = ea;
        }

        private void InputBoxViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
        }

        #region Execution Commands

        private DelegateCommand _oKCommand;

        public DelegateCommand OKCommand => _oKCommand ?? (_oKCommand = new DelegateCommand(ExecuteOKCommand, CanExecuteOKCommand));

        private bool CanExecuteOKCommand()
        {
            return true;
        }

        /// <summary>
        /// The blank check runs first and only when AllowEmptyInput is false; the
        /// forbidden-character check follows, and the first failing check returns. Example:
        /// forbidden '/' with input "a/b" fails on '/'. With AllowEmptyInput true and null input,
        /// the character check is skipped and null is returned under "UserInput".
        /// </summary>
        private void ExecuteOKCommand()
        {
            if (!AllowEmptyInput)
            {
                if (string.IsNullOrWhiteSpace(UserInput))
                {
                    MessageBox.Show("The input is blank. Please try again", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
            }

            // A null or empty IllegalCharacters array turns this check off.
            if (IllegalCharacters != null && IllegalCharacters.Any() && UserInput != null)
            {
                foreach (var ic in IllegalCharacters)
                {
                    if (UserInput.Contains(ic))
                    {
                        MessageBox.Show("The input provided contains illegal characters. Please try again", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return;
                    }
                }
            }

            var result = new DialogResult(ButtonResult.OK);
            result.Parameters.Add("UserInput", UserInput);
            RequestClose(result);
        }


        private DelegateCommand _cancelCommand;

        public DelegateCommand CancelCommand => _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand));

        private void ExecuteCancelCommand()
        {
            var result = new DialogResult(ButtonResult.Cancel);
            RequestClose(result);
        }
        #endregion

        #region IDialogAware methods. Not necessarily utilized but has to exist
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        /// <summary>
        /// Besides "Title" and "Prompt", the keys match the property names "UserInput",
        /// "IllegalCharacters" and "AllowEmptyInput".
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            this.Title = parameters.GetValue<string>("Title");
            this.Prompt = parameters.GetValue<string>("Prompt");
            this.UserInput = parameters.GetValue<string>(nameof(UserInput));
            this.IllegalCharacters = parameters.GetValue<char[]>(nameof(IllegalCharacters));
            this.AllowEmptyInput = parameters.GetValue<bool>(nameof(AllowEmptyInput));
            // Published once the initial text is in place.
            _ea.GetEvent<SelectAllTextEvent>().Publish();
        }

        public event Action<IDialogResult> RequestClose;
        #endregion

        #region Public Properties
        public bool AllowEmptyInput
        {
            get { return _allowEmptyInput; }
            set { SetProperty(ref _allowEmptyInput, value); }
        }
        public char[] IllegalCharacters
        {
            get { return _illegalCharacters; }
            set { SetProperty(ref _illegalCharacters, value); }
        }
        public string Prompt
        {
            get { return _prompt; }
            set { SetProperty(ref _prompt, value); }
        }
        public string UserInput
        {
            get { return _userInput; }
            set { SetProperty(ref _userInput, value); }
        }
        public bool EnableOKButton
        {
            get { return _enableOKButton; }
            set { SetProperty(ref _enableOKButton, value); }
        }
        #endregion
    }
}
