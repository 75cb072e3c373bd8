/*
 * Entry page of the licensing flow. Its two commands navigate the "Content" region to the
 * free-trial page or the license-key page. Neither command has a CanExecute check, so both stay
 * enabled while IsBusy is set.
 */
using Microsoft.WindowsAPICodePack.Dialogs;
using Prism.Commands;
using Prism.Regions;
using CyraVik.Common.Updates;

namespace CyraVik.Common.Forms.ViewModels
{
    public class SSIWelcomePageViewModel : LicensingWindowViewBase
    { 
        /// <summary>
        /// Kept here as well because the base class's regionManager field is private and not
        /// visible to this class.
        /// </summary>
        private readonly IRegionManager regionManager;

        public SSIWelcomePageViewModel(IRegionManager regionManager) : base(regionManager)
        {
            this.regionManager = regionManager;
        }

        private DelegateCommand _navigateToStartTrialPage;

        public DelegateCommand NavigateToStartTrialPage =>
            _navigateToStartTrialPage ?? (_navigateToStartTrialPage = new DelegateCommand(ExecuteNavigateToStartTrialPage));

        void ExecuteNavigateToStartTrialPage()
        {       
            regionManager.Regions["Content"].RequestNavigate("SSIStartFreeTrialPage");
        }

        

        private DelegateCommand _navigateToEnterLicenseKeyPage;

        public DelegateCommand NavigateToEnterLicenseKeyPage =>
            _navigateToEnterLicenseKeyPage ?? (_navigateToEnterLicenseKeyPage = new DelegateCommand(ExecuteNavigateToEnterLicenseKeyPage));

        void ExecuteNavigateToEnterLicenseKeyPage()
        {
            regionManager.Regions["Content"].RequestNavigate("SSIEnterLicenseKeyPage");
        }
    }
}
