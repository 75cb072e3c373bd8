/*
 * Base for licensing pages that binds an error flag and the user's email. Its exit command
 * publishes ShellWindowCloseEvent through the event aggregator, which ShellWindowViewModel answers
 * by invoking its CloseAction. Subclasses can read a placeholder license key from the registry to
 * prefill their input.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Registry;

namespace CyraVik.Common.Forms.ViewModels
{
	public abstract class LicensingPageViewModel :LicensingWindowViewBase
	{
		/// <summary>
		/// Key under which SSIEnterLicenseKeyFormViewModel stores the activation details in the
		/// navigation parameters when it moves to the success page.
		/// </summary>
		public const string CONST_LICENSE_RETURN_KEY = "Return";

		private readonly IRegionManager regionManager;

		private readonly IEventAggregator eventAggregator;

		private bool _isError;

		public bool IsError
		{
			get => _isError; set
			{
				SetProperty(ref _isError, value);
			}
		}


		private string _userEmail;

		public string UserEmail
		{
			get => _userEmail; set
			{
				SetProperty(ref _userEmail, value);
			}
		}

		private DelegateCommand _exitCommand;

		public DelegateCommand ExitCommand =>
			_exitCommand ?? (_exitCommand = new DelegateCommand(ExecuteOKCommand));

		/// <summary>
		/// Publishes the close event with no payload, so every subscriber decides for itself how to
		/// close.
		/// </summary>
		void ExecuteOKCommand()
		{
			eventAggregator.GetEvent<ShellWindowCloseEvent>().Publish();
		}

		public LicensingPageViewModel(IRegionManager regionManager, IEventAggregator eventAggregator) : base(regionManager)
		{
			this.regionManager = regionManager;
			this.eventAggregator = eventAggregator;
		}

		/// <summary>
		/// Reads the LicenseKeyPlaceholder value under Software\CyraVik, passing an empty default
		/// argument to RegistryHelper.
		/// </summary>
		protected string GetPlaceholderLicenseKey()
		{
			string defaultLicensekey = RegistryHelper.GetRegistryKeyValue(@"Software\CyraVik", "LicenseKeyPlaceholder", "");
			return defaultLicensekey;
		}
	}
}
