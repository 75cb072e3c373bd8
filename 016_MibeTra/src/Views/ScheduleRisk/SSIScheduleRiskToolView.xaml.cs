/*
 * Displays the progress of a schedule risk operation in a progress bar and a message label. Three
 * Prism events from the shared event aggregator drive the display, each subscribed in the
 * constructor. The handlers for values and messages queue their writes on the application
 * dispatcher and block until those writes finish. The maximum is assigned directly from the thread
 * that published it.
 */
using Prism.Events;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Threading;

namespace MibeTra.Views.ScheduleRisk
{
    /// <summary>
    /// Interaction logic for SSIScheduleRiskToolView.xaml
    /// </summary>
    public partial class SSIScheduleRiskToolView : SSIUserControl, IComponentConnector
    {
        public SSIScheduleRiskToolView()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // Handlers run on the publisher's thread under PublisherThread. Passing false keeps
            // the subscription weak, so the view can be collected without unsubscribing.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // This write runs only after the dispatcher has processed work above idle priority,
            // such as rendering, and Wait blocks the caller until then. The Render-priority call
            // that follows writes the same text once more.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This has no dispatcher hop, so the maximum must be published from the UI thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // The value is clamped to the bar's range: with Maximum 10, a val of 7 shows 70
            // percent and 11 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
