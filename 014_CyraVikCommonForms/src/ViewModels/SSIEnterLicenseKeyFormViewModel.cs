/*
 * Page where the user enters a license key and email to activate the product, or asks for a key by
 * email. Activation runs on a worker task while IsBusy is true. IsBusy disables both commands
 * until the task ends. The result sets IsError and Message. On success the license region moves to
 * the startup success page with the details attached.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Licensing;
using CyraVik.Common.Registry;
using CyraVik.Common.TextServices;
using System.Threading.Tasks;
using TS = System.Threading.Tasks;
using Forms = System.Windows.Forms;

namespace CyraVik.Common.Forms.ViewModels
{
	public class SSIEnterLicenseKeyFormViewModel : LicensingPageViewModel
	{
		private readonly IRegionManager regionManager;
		private readonly IEventAggregator eventAggregator;

		private IAldeTix _ssiApp;

		private string _licenseKeyValue;

		public string LicenseKeyValue
		{
			get => _licenseKeyValue; set
			{
				SetProperty(ref _licenseKeyValue, value);
			}
		}


		public SSIEnterLicenseKeyFormViewModel(IRegionManager regionManager, IEventAggregator eventAggregator, IAldeTix ssiApp) : base(regionManager, eventAggregator)
		{
			this._ssiApp = ssiApp;
			// ObservesProperty makes both commands re-query CanExecute whenever IsBusy changes, so
			// their buttons grey out during activation.
			AttemptToActivateLicense.ObservesProperty(() => IsBusy);
			RequestLicenseKeyCommand.ObservesProperty(() => IsBusy);
			this.regionManager = regionManager;
			this.eventAggregator = eventAggregator;
			this.Title = "Enter License Key";
			// The key box starts with the registry placeholder, so LicenseKeyValue is never left
			// unset after construction.
			LicenseKeyValue = GetPlaceholderLicenseKey();
		}

		private DelegateCommand _attemptToActivateLicense;

		public DelegateCommand AttemptToActivateLicense =>
			_attemptToActivateLicense ?? (_attemptToActivateLicense = new DelegateCommand(ExecuteAttemptToActivateLicense, CanExcuteAttemptToActivateLicense));

		bool CanExcuteAttemptToActivateLicense()
		{
			return !IsBusy;
		}

		/// <summary>
		/// IsError is the inverse of the activated flag, so a failed activation shows its message
		/// as an error. Success navigates the "BRASATECEnterLicenseKeyOnly" region to
		/// "SSIStartupSuccessPage" with the details under the Return key. IsBusy is reset only
		/// after all of this, which turns the commands back on.
		/// </summary>
		async void ExecuteAttemptToActivateLicense()
		{
			IsBusy = true;
			var details = await AttemptToRegisterLicenseKeAsync();
			IsError = !details.activated;
			Message = details.message;
			if (details.activated)
			{
				var navParams = new NavigationParameters();
				navParams.Add(CONST_LICENSE_RETURN_KEY, details);
				this.regionManager.Regions["BRASATECEnterLicenseKeyOnly"]
					.RequestNavigate("SSIStartupSuccessPage", navParams);
			}

			IsBusy = false;
		}

		private DelegateCommand _requestLicenseKey;

		public DelegateCommand RequestLicenseKeyCommand =>
			_requestLicenseKey ?? (_requestLicenseKey = new DelegateCommand(ExecuteCommandName, CanExecuteCommandName));

		void ExecuteCommandName()
		{
			this._ssiApp.RequestLicenseKeyByEmail();
		}

		bool CanExecuteCommandName()
		{
			return !IsBusy;
		}

		ISSIActivationDetails AttemptToRegisterLicenseKey()
		{
			// The email is checked before the application is called. An invalid address gives a
			// container-resolved details object with activated false and a fixed message, so
			// callers always get details back.
			if (TextHelper.IsValidEmail(UserEmail))
			{
				return this._ssiApp.ActivateUser(LicenseKeyValue, UserEmail);
			}
			else
			{
				ISSIActivationDetails details =
					ContainerLocator.Container.Resolve<ISSIActivationDetails>();

				details.activated = false;
				details.message = "Invalid email entered.";

				return details;
			}
		}

		Task<ISSIActivationDetails> AttemptToRegisterLicenseKeAsync()
		{
			// Runs the blocking activation on the thread pool so the awaiting UI thread stays
			// responsive.
			return TS.Task.Run(() => AttemptToRegisterLicenseKey());
		}
	}
}
