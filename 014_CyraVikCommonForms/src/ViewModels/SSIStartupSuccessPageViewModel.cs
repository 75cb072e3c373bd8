/*
 * Final licensing page. It shows the activation message that arrives with navigation under
 * "Return", and its OK command publishes ShellWindowCloseEvent so the shell can close the
 * licensing window.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Licensing;

namespace CyraVik.Common.Forms.ViewModels
{
    public class  SSIStartupSuccessPageViewModel : LicensingWindowViewBase, INavigationAware
    {
        private readonly IEventAggregator eventArggregator;
        private DelegateCommand _okCommand;

        public IRegionManager RegionManager { get; }

        public DelegateCommand OKCommand =>
            _okCommand ?? (_okCommand = new DelegateCommand(ExecuteOKCommand));

        private void ExecuteOKCommand()
        {
            eventArggregator.GetEvent<ShellWindowCloseEvent>().Publish(); ;
        }

        public SSIStartupSuccessPageViewModel(IRegionManager regionManager, IEventAggregator evenArggregator) : base(regionManager)
        {
            this.RegionManager = regionManager;          
            this.eventArggregator = evenArggregator;
        }

        /// <summary>
        /// Returning false tells Prism not to reuse an existing instance, so each navigation here
        /// gets a fresh page and view model.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return false;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
            
        }

        public void OnNavigatedTo(NavigationContext navigationContext)
        {
            // The senders store the details under CONST_LICENSE_RETURN_KEY, so this key has to
            // match it.
            ISSIActivationDetails details = navigationContext.Parameters.GetValue<ISSIActivationDetails>("Return");
            Message = details.message;
        }
    }
}
