/*
 * Backs a task pane whose commands each forward one text operation to the injected toolbox:
 * trimming, proper casing, and adding a common prefix or suffix. The prefix and suffix commands
 * first ask the toolbox for the text and go on only if some is given. Initialize and Dispose do no
 * work.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Commands;
using CyraVik.Common.Events;
using TalteRo.Toolbox;
using System;

namespace MibeTra.ViewModels
{
    public class ToolboxViewModel : ITaskPaneViewModel, IDisposable
    {
        /// <summary>
        /// The only collaborator; every command delegates to it.
        /// </summary>
        private readonly ISSIToolbox _toolbox;

        public event EventHandler CloseRequested;

        public ToolboxViewModel(ISSIToolbox toolbox)
        {
            _toolbox = toolbox;
        }

        public void Initialize()
        {
            
        }

        private DelegateCommand _trimTextCommand;
        public DelegateCommand TrimTextCommand =>
            _trimTextCommand ?? (_trimTextCommand = new DelegateCommand(ExecuteTrimTextCommand));

        void ExecuteTrimTextCommand()
        {
            _toolbox.TrimText();
        }

        private DelegateCommand _properCaseCommand;
        public DelegateCommand ProperCaseCommand =>
            _properCaseCommand ?? (_properCaseCommand = new DelegateCommand(ExecuteProperCaseCommand));

        void ExecuteProperCaseCommand()
        {
            _toolbox.MakeTextProperCase();
        }

        private DelegateCommand _addCommonPrefixCommand;
        public DelegateCommand AddCommonPrefixCommand =>
            _addCommonPrefixCommand ?? (_addCommonPrefixCommand = new DelegateCommand(ExecuteAddCommonPrefixCommand));

        void ExecuteAddCommonPrefixCommand()
        {
            // A null, empty or whitespace-only answer such as "  " ends the command without
            // calling AddCommonPrefix. The suffix command follows the same rule.
            var prefix = _toolbox.GetPrefixText();
            if (string.IsNullOrWhiteSpace(prefix))
                return;

            _toolbox.AddCommonPrefix(prefix);

        }

        private DelegateCommand _addCommonSuffixCommand;
        public DelegateCommand AddCommonSuffixCommand =>
            _addCommonSuffixCommand ?? (_addCommonSuffixCommand = new DelegateCommand(ExecuteAddCommonSuffixCommand));

        void ExecuteAddCommonSuffixCommand()
        {
            var suffix = _toolbox.GetSuffixText();
            if (string.IsNullOrWhiteSpace(suffix))
                return;

            _toolbox.AddCommonSuffix(suffix);
        }

        public void Dispose()
        {
        }
    }
}
