/*
 * Shell window view model for the licensing window. While ShowWelcomePage is true,
 * DisableCloseButtonCommand can execute and cancels a window close by setting Cancel on its
 * argument. A ShellWindowCloseEvent from the event aggregator runs CloseAction, which the view has
 * to supply. CallingWindow wraps a raw window handle as an IWin32Window for Windows Forms calls
 * that need an owner.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using System;
using System.ComponentModel;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Forms.Events;
using System.Windows.Forms;

namespace CyraVik.Common.Forms.ViewModels
{
	public class ShellWindowViewModel : LicensingWindowViewBase
	{
		public DelegateCommand<CancelEventArgs> DisableCloseButtonCommand =>
			disableCloseButtonCommand  ?? (disableCloseButtonCommand  = new DelegateCommand<CancelEventArgs>(ExecuteDisableCloseButtonCommand, CanExecuteDisableCloseButtonCommand));

		private DelegateCommand<CancelEventArgs> disableCloseButtonCommand;
		void ExecuteDisableCloseButtonCommand(CancelEventArgs parameter)
		{
			// A null argument leaves nothing to cancel, so it is ignored.
			if (parameter == null)
			{
				return;
			}

			parameter.Cancel = true;
		}

		bool CanExecuteDisableCloseButtonCommand(CancelEventArgs parameter)
		{
			// Can execute only while the welcome page shows; the ObservesProperty call in the
			// constructor re-queries this when ShowWelcomePage changes.
			return ShowWelcomePage;
		}


		public System.Action CloseAction { get; set; }

		private bool _showWelcomePage;

		public bool ShowWelcomePage
		{
			get => _showWelcomePage; set
			{
				SetProperty(ref _showWelcomePage, value);
			}
		}

		private readonly IRegionManager regionManager;

		public ShellWindowViewModel(IRegionManager regionManager, IEventAggregator eventAggregator) : base(regionManager)
		{
			this.regionManager = regionManager;
			this.EventAggregator = eventAggregator;
			this.DisableCloseButtonCommand.ObservesProperty(() => ShowWelcomePage);
			EventAggregator.GetEvent<ShellWindowCloseEvent>().Subscribe(OnShellWindowCloseRequested);
			Title = "Enter License Key";
		}



		void OnShellWindowCloseRequested()
		{
			// If the view has not assigned CloseAction yet, a close request is dropped.
			if (CloseAction != null)
			{
				CloseAction();
			}
		}

		public IEventAggregator EventAggregator { get; }
	}

	public class CallingWindow : IWin32Window
	{
		/// <summary>
		/// Settable handle, so any native window can act as an owner.
		/// </summary>
		public IntPtr Handle { get; set; }
	}
}
