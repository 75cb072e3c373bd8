/*
 * Task-pane view for dependency tracing that reports progress. The constructor resolves a
 * DependencyTracerViewModel from the shared container as its DataContext, then subscribes to the
 * progress maximum, value and message events on the event aggregator. Value and message changes
 * are dispatched to the application dispatcher and awaited. The maximum is set on the bar
 * directly.
 */
using System;
using Prism.Ioc;
using CyraVik.Common.ProgressIndication;
using MibeTra.ViewModels;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class DependencyTracerHorizontal : CyraVik.WPF.Extended.SSIUserControl, ITaskPaneView
    {
        public DependencyTracerHorizontal()
        {
            InitializeComponent();

            var container = Prism.Ioc.ContainerLocator.Container;

            // The view model comes from the container, not from the XAML, so bindings resolve
            // against whatever instance the container returns.
            DataContext = container.Resolve<DependencyTracerViewModel>();

            var eventAggregator = container.Resolve<Prism.Events.IEventAggregator>();

            eventAggregator.GetEvent<PassProgressBarMax>()
                .Subscribe(SetProgressBarMax);

            eventAggregator.GetEvent<PassProgressBarValue>()
                .Subscribe(SetProgressBarValue);

            eventAggregator.GetEvent<PassProgressBarMessage>()
                .Subscribe(SetProgressMessage);
        }

        /// <summary>
        /// Applies the message at ApplicationIdle priority and waits, then applies it again at
        /// Render priority and waits. The handler returns only once both writes have run.
        /// </summary>
        private void SetProgressMessage(string message)
        {
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.ApplicationIdle,
                new Action(() =>
                {
                    lblProgressMessage.Text = message;
                })
            ).Wait();
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.Render,
                new Action(() =>
                {
                    lblProgressMessage.Text = message;
                })
            ).Wait();
        }

        /// <summary>
        /// Writes pbar directly, with no dispatcher call.
        /// </summary>
        private void SetProgressBarMax(int max)
        {
            pbar.Maximum = max;
        }

        /// <summary>
        /// Two waited dispatches of the same value, idle priority first, then render.
        /// </summary>
        private void SetProgressBarValue(int val)
        {
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.ApplicationIdle,
                new Action(() =>
                {
                    pbar.Value = val;
                })
            ).Wait();
            Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.Render,
                new Action(() =>
                {
                    pbar.Value = val;
                })
            ).Wait();
        }
    }
}
