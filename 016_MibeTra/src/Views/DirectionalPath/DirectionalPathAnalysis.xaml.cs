using CyraVik.WPF.Extended;
using System;
using System.Windows;
using Prism.Events;
using CyraVik.Common.ProgressIndication;
// required to use the IContainerProviderExtensions.Resolve<IRegionManager>() extension method
using Prism.Ioc;

namespace MibeTra.Views.DirectionalPath
{
    /// <summary>
    /// Interaction logic for DirectionalPathAnalysis.xaml
    /// </summary>
    public partial class DirectionalPathAnalysis : SSIUserControl
    {
        // remove dependency on Unity
        // https://stackoverflow.com/questions/46940872/best-practices-to-avoid-unity-container-in-the-app-for-prism
        // https://stackoverflow.com/questions/43467579/how-to-get-ievents-from-regions-in-prism
        // It is often assumed that you need to use dependency injection to inject the IEventAggregator instance i your classes, 
        // but you're free to retrieve it directly if you need it

        public DirectionalPathAnalysis()
        {
            // Must come before the subscriptions, since the handlers need the named controls.
            InitializeComponent();

            // Subscribes to the shared progress events; these are not removed in the shown code,
            // so the view keeps listening after it is closed.
            IEventAggregator eventAgg = ContainerLocator.Container.Resolve<IEventAggregator>();
            eventAgg.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
            eventAgg.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
            eventAgg.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
        }

        /// <summary>
        /// Posts at ApplicationIdle and then Render, waiting on each, so the message shows before
        /// work continues; calling it on the UI thread can block.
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
        /// Writes Maximum directly, so it is only valid on the UI thread.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }
        /// <summary>
        /// The double wait means each progress value is rendered before the caller moves on.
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
    }
}
