using System;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using Prism.Ioc;
using MibeTra.ViewModels;
using MibeTra.Views;

namespace MibeTra.WinFormHosts.InApp
{
    /// <summary>
    /// The Windows Forms control a task pane holds, showing one WPF task pane view. Hiding the pane
    /// disposes the view's data context; showing it again resolves a fresh one of the same type.
    /// </summary>
    public class TaskPaneWinFormHost : UserControl, ITaskPaneWinFormHost
    {
        private readonly ElementHost _host = new ElementHost { Dock = DockStyle.Fill };
        private Type _dataContextType;

        public TaskPaneWinFormHost()
        {
            Controls.Add(_host);
        }

        private FrameworkElement View => _host.Child as FrameworkElement;

        public bool IsWPFDataContexDisposed => View?.DataContext == null;

        public void SetWPFView(ITaskPaneView wpfView)
        {
            _host.Child = wpfView as UIElement;
            _dataContextType = View?.DataContext?.GetType() ?? _dataContextType;
        }

        public bool HasWPFView() => _host.Child != null;

        public void DisposeWPFView()
        {
            DisposeWPFDataContex();
            _host.Child = null;
        }

        public void DisposeWPFDataContex()
        {
            if (View == null) return;
            (View.DataContext as IDisposable)?.Dispose();
            View.DataContext = null;
        }

        public void InitializeWPFDataContex()
        {
            if (View == null) return;
            if (View.DataContext == null && _dataContextType != null)
                View.DataContext = ContainerLocator.Container.Resolve(_dataContextType);
            (View.DataContext as ITaskPaneViewModel)?.Initialize();
        }
    }
}
