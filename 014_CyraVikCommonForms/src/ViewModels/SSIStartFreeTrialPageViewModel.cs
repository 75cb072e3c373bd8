/*
 * Starts a trial licence with the same flow as the key page. It checks UserEmail, calls
 * ActivateUser on a worker thread, shows the message with IsError on failure, and on success
 * navigates the "Content" region to the success page with the activation details. The key sent is
 * the user's extended trial key when HasExtendedTrialKey is set, otherwise a fixed built-in trial
 * code.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using CyraVik.Common.Licensing;
using CyraVik.Common.TextServices;
using System;
using System.Threading.Tasks;
using System.Windows;

namespace CyraVik.Common.Forms.ViewModels
{
    public class SSIStartFreeTrialPageViewModel : LicensingPageViewModel
    {
        private readonly IRegionManager regionManager;
        private readonly IEventAggregator eventAggregator;
        private IAldeTix _ssiApp;       

        private string _extendedTrialKey;
        private bool _hasExtenededTrialKey;
        private DelegateCommand _activateTrialLicense;
        private DelegateCommand _goBack;

        public string ExtendedTrialKey { get { return _extendedTrialKey; }  set { SetProperty(ref _extendedTrialKey, value); } }
        public bool HasExtendedTrialKey { get { return _hasExtenededTrialKey; }  set { SetProperty(ref _hasExtenededTrialKey, value); } }

        public SSIStartFreeTrialPageViewModel(IRegionManager regionManager, IEventAggregator eventAggregator, IAldeTix ssiApp) : base(regionManager, eventAggregator)
        {
            ActivateTrialLicense.ObservesProperty(() => IsBusy);
            GoBack.ObservesProperty(() => IsBusy);

            this.regionManager = regionManager;
            this.eventAggregator = eventAggregator;
            _ssiApp = ssiApp;
        }

        public DelegateCommand ActivateTrialLicense =>
            _activateTrialLicense ?? (_activateTrialLicense = new DelegateCommand(ExecuteActivateTrialLicense, CanExcuteActivateTrialLicense));

        private bool CanExcuteActivateTrialLicense()
        {
            return !IsBusy;
        }

        async void ExecuteActivateTrialLicense()
        {
            IsBusy = true;
            ISSIActivationDetails details = await ValidateTrialKeyAsync();
            // IsError is true exactly when activation failed, which decides how Message is styled.
            IsError = details.activated == false;
            Message = details.message;

            if(details.activated == true)
            {
                var parameters = new NavigationParameters();
                parameters.Add(CONST_LICENSE_RETURN_KEY, details);

                // The details travel under CONST_LICENSE_RETURN_KEY, which the success page reads
                // as "Return".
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
        /// Going back shares the activation guard, so it is disabled while a trial activation is in
        /// progress.
        /// </summary>
        private bool CanExecuteGoBack()
        {
            return CanExcuteActivateTrialLicense();
        }

        /// <summary>
        /// Chooses which key to activate. For example, with HasExtendedTrialKey true and
        /// ExtendedTrialKey " ABC-123 ", ActivateUser receives "ABC-123". With HasExtendedTrialKey
        /// false, it receives the built-in trial code and the entered text is ignored. A malformed
        /// email skips activation entirely.
        /// </summary>
        ISSIActivationDetails ValidateTrialKey()
        {
            if (TextHelper.IsValidEmail(UserEmail))
            {
                if (HasExtendedTrialKey)
                {
                    return _ssiApp.ActivateUser(ExtendedTrialKey.Trim(), UserEmail);
                }
                else
                {
                    return _ssiApp.ActivateUser("CYRAVIKTRIAL30", UserEmail);
                }
            }
            else
            { 
                // Builds the failure result directly as SSIActivationDetails rather than resolving
                // it from the container as the license-key page does.
                return new SSIActivationDetails { activated = false, message = "Invalid email entered."}; 
            }
        }

        /// <summary>
        /// Runs ValidateTrialKey on a thread-pool thread so the page stays responsive during
        /// activation.
        /// </summary>
        Task<ISSIActivationDetails> ValidateTrialKeyAsync()
        {
            return Task.Run(() => { return ValidateTrialKey(); });
        }
    }
}
