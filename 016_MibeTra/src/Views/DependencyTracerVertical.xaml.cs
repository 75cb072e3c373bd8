/*
 * Task-pane view that sets a DependencyTracerViewModel from the Prism container as its
 * DataContext. It listens for progress events, showing their maximum and value on pbar and their
 * message in lblProgressMessage.
 */
using Prism.Events;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using System;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
	/// <summary>
	/// Interaction logic for DependencyTracerVertical.xaml
	/// </summary>
	public partial class DependencyTracerVertical : ITaskPaneView
	{
		public DependencyTracerVertical()
		{
			InitializeComponent();

			IContainerProvider _container = ContainerLocator.Container;
			base.DataContext = _container.Resolve<ViewModels.DependencyTracerViewModel>();
			IEventAggregator eventAggregator = _container.Resolve<IEventAggregator>();
			eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
			eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
			eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
		}

		private void SetProgressMessage(string message)
		{
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() => { lblProgressMessage.Text = message; })).Wait();
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() => { lblProgressMessage.Text = message; })).Wait();
		}
		private void SetProgressBarMax(int max)
		{
			// The maximum is set directly on the calling thread, while value and message go
			// through the dispatcher.
			pbar.Maximum = max;
		}
		private void SetProgressBarValue(int val)
		{
			// Waiting on both dispatcher operations means the caller returns only after pbar shows
			// val at ApplicationIdle and again at Render priority.
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() => { pbar.Value = val; })).Wait();
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() => { pbar.Value = val; })).Wait();
		}
	}
}
