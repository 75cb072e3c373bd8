/*
 * Presents the progress of a long operation in a progress bar and a message label, fed by three
 * Prism events from the shared event aggregator. The constructor binds one handler to each event.
 * Updates to the value and the message are sent through the application dispatcher and waited on,
 * while the maximum is written directly on the publishing thread.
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
    /// Interaction logic for MasterProjectLinker.xaml
    /// </summary>
    public partial class MasterProjectLinker : SSIUserControl, IComponentConnector
    {
        public MasterProjectLinker()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // PublisherThread delivers each event on the publisher's thread. False makes the
            // reference weak, so the view needs no unsubscribe and is not kept alive by the
            // aggregator.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // The idle-priority write waits behind higher-priority dispatcher work, and Wait
            // blocks the caller until it has run. A Render-priority write of the same text
            // follows.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This is a direct write to a UI property, so the publisher must be on the UI thread.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // Value is coerced to the bar's range: with Maximum 100, a val of 30 shows 30 percent
            // and 150 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
