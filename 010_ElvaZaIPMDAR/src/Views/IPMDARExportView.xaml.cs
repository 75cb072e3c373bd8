/*
 * Displays export progress from three Prism events resolved through the container's
 * IEventAggregator, carrying the bar maximum, the bar value and the message text. Plain Subscribe
 * uses Prism's publisher-thread default, so each handler runs on whichever thread publishes.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using Prism.Ioc;
using Prism.Events;
using CyraVik.Common.ProgressIndication;

namespace ElvaZa.IPMDAR.Views
{
    /// <summary>
    /// Interaction logic for IPMDARExportView.xaml
    /// </summary>
    public partial class IPMDARExportView : CyraVik.WPF.Extended.SSIUserControl
    {
        #region Constructor
        public IPMDARExportView()
        {
            InitializeComponent();
            var eventAggregator = ContainerLocator.Container.Resolve<IEventAggregator>();

            eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
            eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
            eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
        }
        #endregion

        #region ProgressBar
        private void SetProgressMessage(string message)
        {
            // Each BeginInvoke is followed by Wait, which blocks the caller until that operation
            // has run. The ApplicationIdle one runs only after all higher-priority dispatcher
            // work, including pending rendering, and the Render one runs after that; both write
            // the same text.
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle,
            new Action(() =>
            {
                lblProgressMessage.Text = message;
            })).Wait();

            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, 
            new Action(() =>
            {
                lblProgressMessage.Text = message;
            })).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // Writes the bar directly without the dispatcher, so this event has to be published on
            // the UI thread.
            pbar.Maximum = max;
        }

        private void SetProgressBarValue(int val)
        {
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle,
            new Action(() =>
            {
                pbar.Value = val;
            })).Wait();

            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Render, 
            new Action(() =>
            {
                pbar.Value = val;
            })).Wait();
        }
        #endregion
    }
}
