/*
 * Mirrors progress reported by a long operation in a progress bar and a label. Three Prism events
 * from the shared event aggregator drive it, each bound to one handler in the constructor.
 * Progress values and messages go through the application dispatcher and are waited on before the
 * handler returns. The maximum is set straight from the publishing thread, so that event has to
 * come from the UI thread.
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
    /// Interaction logic for ExternalDependencyIdentifier.xaml
    /// </summary>
    public partial class ExternalDependencyIdentifier : SSIUserControl, IComponentConnector
    {
        public ExternalDependencyIdentifier()
        {
            this.InitializeComponent();
            IEventAggregator eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();
            // With PublisherThread the handler executes on the publisher's thread. With false the
            // aggregator holds the view weakly, so the view is not kept alive and needs no
            // explicit unsubscribe.
            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(new Action<int>(this.SetProgressBarMax), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(new Action<int>(this.SetProgressBarValue), ThreadOption.PublisherThread, false);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(new Action<string>(this.SetProgressMessage), ThreadOption.PublisherThread, false);
        }

        private void SetProgressMessage(string message)
        {
            // The first write is queued at ApplicationIdle, so it runs only after higher-priority
            // work such as rendering has drained, and Wait blocks until it has. The second write
            // repeats the text at Render priority.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => lblProgressMessage.Text = message)).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This writes a UI property directly and has no dispatcher call.
            pbar.Maximum = (double)max;
        }

        private void SetProgressBarValue(int val)
        {
            // ProgressBar clamps Value between Minimum and Maximum: with Maximum 4, a val of 3
            // shows three quarters and 9 shows as full.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, (Delegate)(System.Action)(() => pbar.Value = (double)val)).Wait();
        }
    }
}
