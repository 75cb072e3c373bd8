/*
 * Base view model for licensing pages. It holds the bindable Message shown on the page and a
 * command that opens the product website, gated on IsBusy.
 */
using Prism.Commands;
using Prism.Regions;
using CyraVik.Common.Licensing;
using System.Windows.Controls;

namespace CyraVik.Common.Forms.ViewModels
{
    public class LicensingWindowViewBase : CommonViewModelBase
    {
        private readonly IRegionManager regionManager;
        private string _message;

        public string Message { get { return _message; } set { SetProperty(ref _message, value); } }

        public LicensingWindowViewBase(IRegionManager regionManager)
        {
            this.regionManager = regionManager;
        }
        private DelegateCommand _visitCyraVikWebsiteCommand;

        public DelegateCommand VisitCyraVikWebsiteCommand =>
            _visitCyraVikWebsiteCommand ?? (_visitCyraVikWebsiteCommand = new DelegateCommand(ExecuteVisitCyraVikWebsiteCommand, CanExecuteVisitCyraVikWebsiteCommand));

        /// <summary>
        /// Process.Start receives the fixed website address and opens it with the system's handler
        /// for http links.
        /// </summary>
        void ExecuteVisitCyraVikWebsiteCommand()
        {
            System.Diagnostics.Process.Start("http://www.cyravik.example");
        }

        private bool CanExecuteVisitCyraVikWebsiteCommand()
        {
            return !IsBusy;
        }
    }
}
