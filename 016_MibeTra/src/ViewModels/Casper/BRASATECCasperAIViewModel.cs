/*
 * Chat pane view model that shows a user's prompt and then a canned reply typed out one character
 * at a time. Sending appends a right-aligned prompt bubble and a pulsing, left-aligned
 * "Thinking...." bubble, waits, and then overwrites that placeholder with the reply. IsBusy stays
 * true from the send until the typing ends, and both commands observe it, so neither sending nor
 * clearing is possible while a reply is in progress. Clearing empties the chat list and resets
 * HasUserPrompted.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using Prism.Commands;
using Prism.Mvvm;

using CyraVik.Common.Forms.ViewModels;

using MibeTra.Models;


namespace MibeTra.ViewModels.Casper
{
    public class BRASATECCasperAIViewModel : CommonViewModelBase, ITaskPaneViewModel, IDisposable
    {
        public event EventHandler CloseRequested;

        private string _userPrompt;
        public string UserPrompt { get => _userPrompt; set => SetProperty(ref _userPrompt, value); }        
        
        private bool _hasUserPrompted;
        public bool HasUserPrompted { get => _hasUserPrompted; set => SetProperty(ref _hasUserPrompted, value); }

        ObservableCollection<CasperChat> _casperChats = new ObservableCollection<CasperChat>();
        public ObservableCollection<CasperChat> CasperChats
        {
            get => _casperChats;
            set => SetProperty(ref _casperChats, value);
        }

        public BRASATECCasperAIViewModel()
        {
            HasUserPrompted = false;
            // ObservesProperty raises CanExecuteChanged whenever IsBusy changes, so the buttons
            // re-check the IsBusy == false conditions below without manual calls.
            this.EnterUserPromptCommand.ObservesProperty(() => this.IsBusy);
            this.ClearCasperChatsCommand.ObservesProperty(() => this.IsBusy);
        }

        #region Delegate Commands

        private DelegateCommand _enterUserPromptCommand;
        public DelegateCommand EnterUserPromptCommand => _enterUserPromptCommand ?? (_enterUserPromptCommand = new DelegateCommand(ExecuteEnterUserPromptCommand, CanExecuteEnterUserPromptCommand));
        /// <summary>
        /// This is async void because DelegateCommand takes a plain Action. Control returns to the
        /// caller at the first await, and the rest resumes on the captured UI context.
        /// </summary>
        async void ExecuteEnterUserPromptCommand()
        {
            HasUserPrompted = true;
            IsBusy = true;
            
            CasperChats.Add(new CasperChat()
            {
                ChatType = CasperChatType.Prompt,
                HorizontalAlignment = HorizontalAlignment.Right,
                BorderThickness = 1, 
                CornerRadius = 4, 
                Text = this.UserPrompt
            });

            // The text is cleared only after the prompt bubble has copied it, which leaves the
            // bound prompt empty for the next entry.
            UserPrompt = string.Empty;

            CasperChats.Add(new CasperChat()
            {
                ChatType = CasperChatType.Response,
                HorizontalAlignment = HorizontalAlignment.Left,
                BorderThickness = 0,
                IsPulsing = true, 
                CornerRadius = 0, 
                Text = "Thinking...."
            });
            // Yield lets the prompt and placeholder render first, and the two-second pause that
            // follows is awaited so the UI thread stays responsive.
            await Task.Yield();
            await Task.Delay(2000);

            // The placeholder added above is still the last item, because clearing is disabled
            // while busy. The reply has 59 characters, so at 40 ms each it types for about 2.4 s
            // after the 2 s pause.
            await TypeTextAsync(CasperChats.Last(), $"Hi! I'm Casper. I'm named after a very cute and fluffy dog.", 40);

            IsBusy = false;
        }

        /// <summary>
        /// The method stops the pulse, blanks the text, and then appends one character per delay.
        /// Each await resumes on the UI context, so typing 10 characters at the default 30 ms takes
        /// about 300 ms.
        /// </summary>
        private async Task TypeTextAsync(CasperChat chat, string fullText, int delayMs = 30)
        {
            chat.IsPulsing = false;
            chat.Text = string.Empty;
            foreach (char c in fullText)
            {
                chat.Text += c;
                await Task.Delay(delayMs);
            }
        }

        private bool CanExecuteEnterUserPromptCommand()
        {
            return IsBusy == false;
        }

        private DelegateCommand _clearCasperChatsCommand;
        public DelegateCommand ClearCasperChatsCommand => _clearCasperChatsCommand ?? (_clearCasperChatsCommand = new DelegateCommand(ExecuteClearCasperChatsCommand, CanExecuteClearCasperChatsCommand));
        void ExecuteClearCasperChatsCommand()
        {
            CasperChats.Clear();
            HasUserPrompted = false;
        }

        private bool CanExecuteClearCasperChatsCommand()
        {
            return IsBusy == false;
        }
        #endregion Delegate Commands

        #region IDispose implementation

        public void Dispose()
        {
        }
        #endregion


        public void Initialize()
        {
        }
    }
}
