/*
 * Reports the progress of a long operation through a progress bar and a message label, fed by
 * three Prism events from the shared event aggregator. The constructor wires one handler to each
 * event. The handlers for the value and the message queue their writes on the application
 * dispatcher and block until those writes have run. The handler for the maximum sets it directly
 * on the thread that published the event.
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

namespace MibeTra.Views.MultiProject
{
    /// <summary>
    /// Interaction logic for ExternalDependencyConverter.xaml
    /// </summary>
    public partial class ExternalDependencyConverter : SSIUserControl, IComponentConnector
    {
        public ExternalDependencyConverter()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // Handlers run on the publishing thread because of PublisherThread. The false flag
            // makes the subscription weak, so a discarded view can be collected without
            // unsubscribing.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // The idle-priority write completes only once the dispatcher has cleared work of
            // higher priority, and Wait holds the caller until then. The same text is then written
            // again at Render priority.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This is assigned without marshalling, so it works only when the maximum event is
            // raised on the UI thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // The value is coerced into the bar's range: with Maximum 20, a val of 5 shows a
            // quarter filled and 25 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
