/*
 * Prism dialog asking whether to download an available update. OnDialogOpened takes the
 * application name and update info from the dialog parameters. Yes and No close the dialog through
 * RequestClose with the matching ButtonResult, which the caller reads. A third command opens the
 * release notes address from the update info.
 */
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common.Updates;
using System;
using System.Diagnostics;

namespace CyraVik.Common.Forms.ViewModels
{
	public class SSIQuickUpdateAskerViewModel : CommonViewModelBase, IDialogAware
	{
		public event Action<IDialogResult> RequestClose;

		private string _ssiAppName;

		public string SSIAppName
		{
			get => _ssiAppName; set
			{
				SetProperty(ref _ssiAppName, value);
			}
		}

		private BRASATECUpdateInfo _updateInfo;

		public BRASATECUpdateInfo UpdateInfo
		{
			get => _updateInfo; set
			{
				SetProperty(ref _updateInfo, value);
			}
		}


		public SSIQuickUpdateAskerViewModel()
		{
			Title = "Download Update?";
		}

		private DelegateCommand _yesCommand;

		public DelegateCommand YesCommand =>
			_yesCommand ?? (_yesCommand = new DelegateCommand(ExecuteYesCommand));

		void ExecuteYesCommand()
		{
			IDialogResult result = new DialogResult(ButtonResult.Yes);
			// RequestClose is set by the Prism dialog service once the dialog is shown; the Yes
			// result tells the caller to go ahead with the download.
			RequestClose(result);
		}

		private DelegateCommand _noCommand;

		public DelegateCommand NoCommand =>
			_noCommand ?? (_noCommand = new DelegateCommand(ExecuteNoCommand));

		void ExecuteNoCommand()
		{
			IDialogResult result = new DialogResult(ButtonResult.No);
			RequestClose(result);
		}

		private DelegateCommand _viewReleaseNotesCommand;

		public DelegateCommand ViewReleaseNotesCommand =>
			_viewReleaseNotesCommand ?? (_viewReleaseNotesCommand = new DelegateCommand(ExecuteViewReleaseNotesCommand));

		void ExecuteViewReleaseNotesCommand()
		{
			// Process.Start hands the release notes address to the shell; UpdateInfo comes from
			// OnDialogOpened.
			Process.Start(UpdateInfo.ReleaseNotesUrl);
		}

		public bool CanCloseDialog()
		{
			// Closing is never blocked, so the window's own close button also works.
			return true;
		}

		public void OnDialogClosed()
		{

		}

		public void OnDialogOpened(IDialogParameters parameters)
		{
			// With null parameters both properties stay null. Otherwise each value is read by its
			// key.
			this.SSIAppName = parameters?.GetValue<String>("AppName");

			this.UpdateInfo = parameters?.GetValue<BRASATECUpdateInfo>("UpdateInfo");
		}

	}
}
