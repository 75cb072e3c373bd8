using System;
using System.Windows;
using Prism.Events;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
// required to use the IContainerProviderExtensions.Resolve<IRegionManager>() extension method
using Prism.Ioc;

namespace MibeTra.Views.MultiProject
{
    /// <summary>
    /// Interaction logic for SyncRemoteProjectsSubprojectList.xaml
    /// </summary>
    public partial class SyncRemoteProjectsSubprojectList : SSIUserControl
    {
        // remove dependency on Unity
        // https://stackoverflow.com/questions/46940872/best-practices-to-avoid-unity-container-in-the-app-for-prism
        // https://stackoverflow.com/questions/43467579/how-to-get-ievents-from-regions-in-prism
        // It is often assumed that you need to use dependency injection to inject the IEventAggregator instance i your classes, 
        // but you're free to retrieve it directly if you need it
        public SyncRemoteProjectsSubprojectList()
        {
            // Must run before subscribing, because the handlers write to pbar and
            // lblProgressMessage, which exist only after this call.
            InitializeComponent();

            // The aggregator is shared, so this view receives progress events published by any
            // caller, not only work started from this screen.
            IEventAggregator eventAgg = ContainerLocator.Container.Resolve<IEventAggregator>();
            // The three subscriptions are never removed in the shown code, so each instance keeps
            // receiving progress events for as long as the aggregator holds them.
            eventAgg.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
            eventAgg.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
            eventAgg.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
        }

        private void SetProgressMessage(string message)
        {
            // The message is posted twice and each post is waited on: first at ApplicationIdle,
            // then at Render, so the text is shown before the publisher continues. Because of the
            // waits, calling this on the UI thread itself can block it.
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
        /// Unlike the other handlers, this sets Maximum directly, so it must be called on the UI
        /// thread.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }
        private void SetProgressBarValue(int val)
        {
            // Same two-step idle-then-render wait as the message handler, so each step of the bar
            // is drawn before the next value arrives.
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
        /// Unhooks the list box events on unload so the list box can be garbage collected.
        /// </summary>
        private void Self_Unloaded(object sender, RoutedEventArgs e)
        {
            ListBoxHelper.UnhookListboxEvents(lstSubprojects);
        }
    }
}
