/*
 * Code-behind for a view that uses the current culture for formatting and shows progress from the
 * Prism event aggregator in its own lblProgressMessage and pbar.
 */
using Prism.Ioc;
using Prism.Regions;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows;
using System.Windows.Markup;

namespace MibeTra.Views
{
	public partial class MultiPath
	{
		private Action _emptyDelegate = delegate { };

		public MultiPath()
		{
			this.InitializeComponent();
			// Without this line, bindings in the view format numbers and dates with WPF's default
			// en-US language rather than the user's culture.
			Language = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.Name);

			// Same progress subscriptions as BRASATECProgressBarUserControl, wired to this view's
			// own label and bar.
			var eventAggregator = ContainerLocator.Container.Resolve<Prism.Events.IEventAggregator>();
			eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
			eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
			eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);			
		}

		void SetProgressMessage(string message)
		{
			// The text is queued at ApplicationIdle and then again at Render. Each Wait returns
			// only after its action has run, so the two updates are applied in that order.
			var x2 = Application.Current.Dispatcher.BeginInvoke(
				  System.Windows.Threading.DispatcherPriority.ApplicationIdle,
				  new Action(() =>
				  {
					  lblProgressMessage.Text = message;
				  }));
			x2.Wait();

			var x3 = Application.Current.Dispatcher.BeginInvoke(
				  System.Windows.Threading.DispatcherPriority.Render,
				  new Action(() =>
				  {
					  lblProgressMessage.Text = message;
				  }));
			x3.Wait();
		}

		void SetProgressBarMax(int max)
		{
			// This is set without the dispatcher, so PassProgressBarMax must be published on the
			// UI thread.
			pbar.Maximum = max;
		}

		void SetProgressBarValue(int val)
		{
			// This uses the same idle-then-render double update as SetProgressMessage.
			var x1 = Application.Current.Dispatcher.BeginInvoke(
				System.Windows.Threading.DispatcherPriority.ApplicationIdle, 
				new Action(() =>
				{
					pbar.Value = val;
				}));
			x1.Wait();
			
			var x2 = Application.Current.Dispatcher.BeginInvoke(
				System.Windows.Threading.DispatcherPriority.Render, 
				new Action(() =>
				{
					pbar.Value = val;
				}));
			x2.Wait();

		}
	}
}
