namespace MibeTra.Views
{
    /// <summary>
    /// A WPF view that a task pane host (<see cref="WinFormHosts.ITaskPaneWinFormHost"/>) can show.
    /// </summary>
    public interface ITaskPaneView
    {
    }

    /// <summary>
    /// Copies a control's picture to the clipboard.
    /// </summary>
    public interface IControlCaptureService
    {
        void CopyAsImage(object control);
    }
}
