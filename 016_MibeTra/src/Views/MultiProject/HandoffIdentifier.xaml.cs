/*
 * Drives a progress bar from two Prism events taken from the shared event aggregator. A third
 * subscription, to the message event, reaches a handler that does nothing. Bar values are queued
 * on the application dispatcher and waited on, while the maximum is set directly from the
 * publishing thread.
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
    /// Interaction logic for HandoffIdentifier.xaml
    /// </summary>
    public partial class HandoffIdentifier : SSIUserControl, IComponentConnector
    {
        public HandoffIdentifier()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // PublisherThread keeps each handler on the publisher's thread. False gives a weak
            // subscription, so the view can be collected without unsubscribing.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        /// <summary>
        /// The handler is empty, so published messages leave this view unchanged.
        /// </summary>
        private void SetProgressMessage(string message)
        {
        }

        private void SetProgressBarMax(int max)
        {
            // Without a dispatcher call, this works only when PassProgressBarMax is published on
            // the UI thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // Wait blocks the caller until the idle-priority write has run after higher-priority
            // work, and the Render-priority write then repeats it. With Maximum 8, a val of 2
            // fills a quarter of the bar, and values above 8 are clamped to full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
