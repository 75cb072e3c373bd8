/*
 * Shows a long operation's progress in a progress bar and a message label, updated only by three
 * Prism events from the shared event aggregator. The constructor subscribes each handler to its
 * event. Values and messages are queued on the application dispatcher and waited on, while the
 * maximum is assigned directly from the publisher's thread.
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
    /// Interaction logic for IntegrateProjects.xaml
    /// </summary>
    public partial class IntegrateProjects : SSIUserControl, IComponentConnector
    {
        public IntegrateProjects()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // Each handler runs on the thread that publishes, as PublisherThread specifies. The
            // weak subscription, set by false, lets the view be collected without unsubscribing.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // Wait holds the caller until this idle-priority write runs, which happens after the
            // dispatcher finishes pending layout and rendering. The following Render-priority
            // write sets the same text again.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This is not marshalled, so the maximum event must be published on the UI thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // The value is kept within the bar's range: with Maximum 50, a val of 25 fills half
            // the bar and 60 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
