// Stands in for Gma.System.MouseKeyHook (global/application keyboard hooks): the application hook
// is a Windows Forms message filter that reports WM_KEYDOWN of this application's message loop.
using System;
using System.Windows.Forms;

namespace Gma.System.MouseKeyHook
{
    public interface IKeyboardMouseEvents : IDisposable
    {
        event KeyEventHandler KeyDown;
    }

    public static class Hook
    {
        public static IKeyboardMouseEvents AppEvents() => new AppKeyboardEvents();

        private sealed class AppKeyboardEvents : IKeyboardMouseEvents, IMessageFilter
        {
            private const int WM_KEYDOWN = 0x100;
            public event KeyEventHandler KeyDown;

            public AppKeyboardEvents() => Application.AddMessageFilter(this);

            public bool PreFilterMessage(ref Message m)
            {
                if (m.Msg != WM_KEYDOWN)
                    return false;
                var e = new KeyEventArgs((Keys)(int)m.WParam | Control.ModifierKeys);
                KeyDown?.Invoke(this, e);
                return e.Handled;
            }

            public void Dispose() => Application.RemoveMessageFilter(this);
        }
    }
}
