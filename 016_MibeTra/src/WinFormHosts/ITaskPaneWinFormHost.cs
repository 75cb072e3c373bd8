/*
 * Contract for a task pane host that holds a WPF view and controls the lifetime of its data
 * context, plus the pane orientation values.
 */
using MibeTra.Views;

namespace MibeTra.WinFormHosts {
    public interface ITaskPaneWinFormHost {
        bool IsWPFDataContexDisposed { get; }
        void SetWPFView(ITaskPaneView wpfView);
        bool HasWPFView();
        void DisposeWPFView();
        void DisposeWPFDataContex();
        void InitializeWPFDataContex();
    }
    public enum TaskPaneOrientation {
        Horizontal = 0,
        Vertical = 1
    }
}
