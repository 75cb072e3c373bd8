/*
 * Shows progress sent through the Prism event aggregator: the constructor subscribes handlers for
 * a bar's maximum, its value and a text label. Value and message updates go through the
 * application dispatcher and wait until they are applied, while the maximum is set directly.
 */
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using Prism.Ioc;
using System;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
	public class BRASATECProgressBarUserControl : SSIUserControl
	{
		protected BRASATECTextBlock progressMessage;
		protected ProgressBar progressBar;

		public BRASATECProgressBarUserControl() : base()
		{
			var eventAggregator = ContainerLocator.Container.Resolve<Prism.Events.IEventAggregator>();
			eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
			eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
			eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
		}

		void SetProgressMessage(string message)
		{
			// The message is queued twice, first at ApplicationIdle and then at Render priority.
			// Each Wait returns only after its action has run, so the Render update always follows
			// the idle one.
			var x2 = Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() =>
			{
				progressMessage.Text = message;
			}));
			x2.Wait();

			var x3 = Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() =>
			{
				progressMessage.Text = message;
			}));
			x3.Wait();
		}

		void SetProgressBarMax(int max)
		{
			// This is not dispatched, so PassProgressBarMax must be published on the thread that
			// owns progressBar.
			progressBar.Maximum = max;
		}

		void SetProgressBarValue(int val)
		{
			// This uses the same idle-then-render double update as SetProgressMessage.
			var x1 = Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() =>
			{
				progressBar.Value = val;
			}));
			x1.Wait();

			var x2 = Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() =>
			{
				progressBar.Value = val;
			}));
			x2.Wait();

		}

	}
}
