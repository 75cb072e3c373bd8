/*
 * Displays the progress of a long operation in a progress bar and a message label. The view reacts
 * only to three Prism events taken from the shared event aggregator, with one handler subscribed
 * per event in the constructor. Value and message updates are queued on the application dispatcher
 * and waited on, while the maximum is written directly from the calling thread.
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
    /// Interaction logic for DistributeProjects.xaml
    /// </summary>
    public partial class DistributeProjects : SSIUserControl, IComponentConnector
    {
        public DistributeProjects()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // PublisherThread runs each handler on whichever thread publishes. Passing false keeps
            // only a weak reference, so these subscriptions do not keep the view alive and need no
            // unsubscribe.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // Wait blocks the caller until the idle-priority assignment has run, which happens
            // only after pending higher-priority dispatcher work such as layout and rendering. The
            // Render-priority call that follows writes the same text again.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // There is no dispatcher hop here, so PassProgressBarMax must be published on the UI
            // thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // The bar clamps the value to its range: with Maximum 10, a val of 5 fills half the
            // bar and 12 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
