/*
 * Activates a license key entered by the user. The activate command checks UserEmail, then calls
 * ActivateUser on a worker thread with the key and email. It shows the returned message, with
 * IsError set on failure. On success it navigates the "Content" region to the success page and
 * passes the activation details along. GoBack returns to the welcome page, and both commands are
 * disabled while IsBusy is set.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using CyraVik.Common;
using CyraVik.Common.Licensing;
using CyraVik.Common.TextServices;
using System;
using System.Threading.Tasks;

namespace CyraVik.Common.Forms.ViewModels
{
    public class SSIEnterLicenseKeyPageViewModel : LicensingPageViewModel
    {
        private readonly IRegionManager regionManager;
        private readonly IEventAggregator eventAggregator;
        private IAldeTix _ssiApp;       

        private string _licenseKeyValue;
        private DelegateCommand _attemptToActivateLicense;
        private DelegateCommand _goBack;

        public string LicenseKeyValue { get { return _licenseKeyValue; } set { SetProperty(ref _licenseKeyValue, value); } }

        public SSIEnterLicenseKeyPageViewModel(IRegionManager regionManager, IEventAggregator eventAggregator, IAldeTix ssiApp) : base(regionManager, eventAggregator)
        {
            _ssiApp = ssiApp;
            AttemptToActivateLicense.ObservesProperty(() => IsBusy);
            GoBack.ObservesProperty(() => IsBusy);

            this.regionManager = regionManager;
            this.eventAggregator = eventAggregator;

            // The key box starts with whatever GetPlaceholderLicenseKey from the base class
            // returns.
            LicenseKeyValue = GetPlaceholderLicenseKey();
        }

        public DelegateCommand AttemptToActivateLicense =>
            _attemptToActivateLicense ?? (_attemptToActivateLicense = new DelegateCommand(ExecuteAttemptToActivateLicense, CanExcuteAttemptToActivateLicense));

        private bool CanExcuteAttemptToActivateLicense()
        {
            return !IsBusy;
        }

        /// <summary>
        /// IsBusy clears only after the result is shown and any navigation is requested, so both
        /// commands stay disabled for the whole activation attempt.
        /// </summary>
        async void ExecuteAttemptToActivateLicense()
        {
            IsBusy = true;
            ISSIActivationDetails details = await AttemptToRegisterLicenseKeAsync();
            // IsError is true exactly when activation failed, so a success message shows as normal
            // text.
            IsError = details.activated == false;
            Message = details.message;

            if(details.activated == true)
            {
                var parameters = new NavigationParameters();
                // The success page reads these details back under the literal key "Return", so
                // this constant and that key have to match.
                parameters.Add(CONST_LICENSE_RETURN_KEY, details);

                regionManager.Regions["Content"].RequestNavigate("SSIStartupSuccessPage", parameters);
            }

            IsBusy = false;
        }

        public DelegateCommand GoBack =>
            _goBack ?? (_goBack = new DelegateCommand(ExecuteGoBack, CanExecuteGoBack));

        private void ExecuteGoBack()
        {            
            regionManager.Regions["Content"].RequestNavigate("SSIWelcomePage");
        }

        /// <summary>
        /// Reuses the activation guard, so going back is blocked while an activation is running.
        /// </summary>
        private bool CanExecuteGoBack()
        {
            return CanExcuteAttemptToActivateLicense();
        }

        /// <summary>
        /// A malformed email never reaches ActivateUser. Instead a failure details object is
        /// resolved from the container and filled with the email error.
        /// </summary>
        ISSIActivationDetails AttemptToRegisterLicenseKey()
        {
            if(TextHelper.IsValidEmail(UserEmail))
            {
                return _ssiApp.ActivateUser(LicenseKeyValue, UserEmail);
            }
            else
            {
                ISSIActivationDetails actDetals = ContainerLocator.Container.Resolve<ISSIActivationDetails>();
                actDetals.activated = false;
                actDetals.message = "Invalid email entered.";
                return actDetals;
            }                  
        }

        /// <summary>
        /// Keeps the possibly slow ActivateUser call off the UI thread.
        /// </summary>
        Task<ISSIActivationDetails> AttemptToRegisterLicenseKeAsync()
        {
            return Task.Run(() => { return AttemptToRegisterLicenseKey(); });
        }
    }
}
