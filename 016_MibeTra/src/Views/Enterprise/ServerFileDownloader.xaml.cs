using CyraVik.WPF.Extended;
using System;
using Prism.Events;
using System.Windows;
using CyraVik.Common.ProgressIndication;
// required to use the IContainerProviderExtensions.Resolve<IRegionManager>() extension method
using Prism.Ioc;

namespace MibeTra.Views.Enterprise
{
    /// <summary>
    /// Interaction logic for ServerFileDownloader.xaml
    /// </summary>
    public partial class ServerFileDownloader : SSIUserControl
    {
        // remove dependency on Unity
        // https://stackoverflow.com/questions/46940872/best-practices-to-avoid-unity-container-in-the-app-for-prism
        // https://stackoverflow.com/questions/43467579/how-to-get-ievents-from-regions-in-prism
        // It is often assumed that you need to use dependency injection to inject the IEventAggregator instance i your classes, 
        // but you're free to retrieve it directly if you need it
        public ServerFileDownloader()
        {
            // Runs before subscribing, because the progress handlers need pbar and
            // lblProgressMessage to exist.
            InitializeComponent();

            // Progress comes through the shared aggregator, so events from any publisher update
            // this view's bar and message.
            IEventAggregator eventAgg = ContainerLocator.Container.Resolve<IEventAggregator>();
            eventAgg.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
            eventAgg.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
            eventAgg.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
        }

        /// <summary>
        /// Posts at ApplicationIdle and then at Render, waiting on each, so the message is drawn
        /// before the publisher goes on; calling it from the UI thread can block it.
        /// </summary>
        private void SetProgressMessage(string message)
        {
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new System.Action(() =>
            {
                lblProgressMessage.Text = message;
            })).Wait();
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new System.Action(() =>
            {
                lblProgressMessage.Text = message;
            })).Wait();
        }
        /// <summary>
        /// Sets Maximum without the dispatcher, so the caller must be on the UI thread.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }
        /// <summary>
        /// The value is set twice, idle then render, and each is waited on so every step is shown.
        /// </summary>
        private void SetProgressBarValue(int val)
        {
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, new System.Action(() =>
            {
                pbar.Value = val;
            })).Wait();
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Render, new System.Action(() =>
            {
                pbar.Value = val;
            })).Wait();
        }


        /// <summary>
        /// Releases the project list box on unload so its event handlers do not keep it in memory.
        /// </summary>
        private void Self_Unloaded(object sender, RoutedEventArgs e)
        {
            ListBoxHelper.UnhookListboxEvents(lstEnterpriseProjecs);
        }
    }
}
