/*
 * Progress view for the schedule sanitizer that binds to a container-resolved view model and
 * subscribes to three Prism events carrying a progress maximum, value and message. The value and
 * message handlers marshal their updates onto the UI dispatcher and block until they are done,
 * while the maximum is set directly.
 */
using MibeTra.ViewModels;
using Prism.Events;
using Prism.Ioc;
using CyraVik.WPF.Extended;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using CyraVik.Common.ProgressIndication;
using MSProjectUtilities;
using System.Windows.Threading;

namespace MibeTra.Views
{
    /// <summary>
    /// Interaction logic for ScheduleSanitizer.xaml
    /// </summary>
    public partial class ScheduleSanitizer : SSIUserControl
    {
        private Action _emptyDelegate = delegate { };
        public ScheduleSanitizer()
        {
            InitializeComponent();
            Prism.Ioc.IContainerProvider _container = ContainerLocator.Container;
            DataContext = _container.Resolve<MibeTra.ViewModels.ScheduleSanitizerViewModel>();
            IEventAggregator _eventAggregator = _container.Resolve<IEventAggregator>();
            // Default Subscribe options run each handler on the publishing thread, so the value
            // and message handlers reach the controls through the dispatcher.
            _eventAggregator.GetEvent<PassProgressBarMax>().Subscribe(SetProgressBarMax);
            _eventAggregator.GetEvent<PassProgressBarValue>().Subscribe(SetProgressBarValue);
            _eventAggregator.GetEvent<PassProgressBarMessage>().Subscribe(SetProgressMessage);
        }

        private void SetProgressMessage(string message)
        {
            // The text is queued twice, at ApplicationIdle and then at Render priority, and each
            // Wait blocks the caller until the dispatcher has run that assignment.
            Application.Current.Dispatcher
                .BeginInvoke(DispatcherPriority.ApplicationIdle
                    , new Action(() => { lblProgressMessage.Text = message; })).Wait();
            Application.Current.Dispatcher
                .BeginInvoke(DispatcherPriority.Render
                    , new Action(() => { lblProgressMessage.Text = message; })).Wait();
        }

        private void SetProgressBarMax(int max)
        {
            // This is not marshalled like the other handlers, so PassProgressBarMax must be
            // published on the UI thread or WPF throws on access to the control.
            pbar.Maximum = max;
        }
        private void SetProgressBarValue(int val)
        {
            Application.Current.Dispatcher
                .BeginInvoke(DispatcherPriority.ApplicationIdle
                    , new Action(() => { pbar.Value = val; })).Wait();
            Application.Current.Dispatcher
                .BeginInvoke(DispatcherPriority.Render
                    , new Action(() => { pbar.Value = val; })).Wait();
            
        }
    }
}
