/*
 * Task-pane view that sets a BRASATEC14PointAssessmentViewModel from the Prism container as its
 * DataContext. It subscribes to three event-aggregator events carrying a progress maximum, value
 * and message, and shows them on the progress bar pbar and the text lblProgressMessage.
 */
using Prism.Events;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

namespace MibeTra.Views
{
	/// <summary>
	/// Interaction logic for BRASATEC14PointAssessment.xaml
	/// </summary>
	public partial class BRASATEC14PointAssessment : ITaskPaneView
	{
		private System.Action _emptyDelegate = delegate { };

		public BRASATEC14PointAssessment()
		{
			InitializeComponent();

			IContainerProvider _container = ContainerLocator.Container;
			// The view model is assigned after InitializeComponent, so bindings declared in the
			// markup resolve against it once DataContext is set.
			base.DataContext = _container.Resolve<ViewModels.BRASATEC14PointAssessmentViewModel>();
			IEventAggregator eventAggregator = _container.Resolve<IEventAggregator>();
			eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
			eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
			eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
		}
		private void SetProgressMessage(string message)
		{
			// Each message is queued twice on the application dispatcher, first at ApplicationIdle
			// and then at Render priority. Wait blocks the publishing thread until each queued
			// action has run.
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() => { lblProgressMessage.Text = message; })).Wait();
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() => { lblProgressMessage.Text = message; })).Wait();
		}
		private void SetProgressBarMax(int max)
		{
			pbar.Maximum = max;
		}
		private void SetProgressBarValue(int val)
		{
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new Action(() => { pbar.Value = val; })).Wait();
			Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new Action(() => { pbar.Value = val; })).Wait();
		}
	}
}
