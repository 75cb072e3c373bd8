/*
 * Shows progress published through Prism events. The constructor resolves the application's event
 * aggregator and subscribes one handler each for the bar maximum, the bar value and the message
 * text. The value and message handlers marshal their writes onto the application dispatcher and
 * block until the writes finish. The maximum is written straight to the bar.
 */
using System;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class ChangeImporterSummaryPage : CyraVik.WPF.Extended.SSIUserControl
    {
        public ChangeImporterSummaryPage()
        {
            InitializeComponent();

            var eventAggregator = Prism.Ioc.ContainerLocator.Container.Resolve<Prism.Events.IEventAggregator>();

            eventAggregator.GetEvent<PassProgressBarMax>()
                .Subscribe(SetProgressBarMax);

            eventAggregator.GetEvent<PassProgressBarValue>()
                .Subscribe(SetProgressBarValue);

            eventAggregator.GetEvent<PassProgressBarMessage>()
                .Subscribe(SetProgressMessage);
        }

        /// <summary>
        /// Queues the text update at ApplicationIdle priority and waits for it. It then queues the
        /// same update at Render priority and waits again, so the caller returns only after both
        /// writes have run.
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
        /// Sets pbar without the dispatcher, on whatever thread delivers the event.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }

        /// <summary>
        /// Uses the same two waited dispatches as SetProgressMessage, here for the bar's current
        /// value.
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
