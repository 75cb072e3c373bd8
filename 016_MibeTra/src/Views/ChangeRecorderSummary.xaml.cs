/*
 * Task-pane view that mirrors progress sent over Prism events. On construction it resolves the
 * container's event aggregator and subscribes handlers for the maximum, the current value and the
 * status message. The value and message updates go through the application dispatcher, and the
 * publisher blocks until they are applied. The maximum is assigned directly to the bar.
 */
using System;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class ChangeRecorderSummary : SSIUserControl, ITaskPaneView
    {
        public ChangeRecorderSummary()
        {
            InitializeComponent();

            var eventAggregator = Prism.Ioc.ContainerLocator.Container
                .Resolve<Prism.Events.IEventAggregator>();

            eventAggregator.GetEvent<PassProgressBarMax>()
                .Subscribe(SetProgressBarMax);

            eventAggregator.GetEvent<PassProgressBarValue>()
                .Subscribe(SetProgressBarValue);

            eventAggregator.GetEvent<PassProgressBarMessage>()
                .Subscribe(SetProgressMessage);
        }

        /// <summary>
        /// Runs the label update twice, first at ApplicationIdle priority and then at Render
        /// priority. Wait blocks after each step, so the message is applied before this handler
        /// returns.
        /// </summary>
        private void SetProgressMessage(string message)
        {
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.ApplicationIdle,
                new Action(() =>
                {
                    lblProgressMessage.Text = message;
                })
            ).Wait();
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.Render,
                new Action(() =>
                {
                    lblProgressMessage.Text = message;
                })
            ).Wait();
        }

        /// <summary>
        /// Assigns the maximum directly rather than through the dispatcher, so it runs on the
        /// thread that delivers the event.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }

        /// <summary>
        /// Uses the same idle-then-render pair of waited dispatches as the message handler.
        /// </summary>
        private void SetProgressBarValue(int val)
        {
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.ApplicationIdle,
                new Action(() =>
                {
                    pbar.Value = val;
                })
            ).Wait();
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.Render,
                new Action(() =>
                {
                    pbar.Value = val;
                })
            ).Wait();
        }
    }
}
