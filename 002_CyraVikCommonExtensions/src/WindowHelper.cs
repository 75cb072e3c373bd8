using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace CyraVik.Common.Extensions
{
    /// <summary>
    /// Screen bounds of a window, in pixels, laid out as the Win32 RECT.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct Rect
    {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }

    public static class WindowHelper
    {
        [DllImport("user32.dll", EntryPoint = "GetWindowRect")]
        private static extern bool NativeGetWindowRect(IntPtr hWnd, ref Rect rect);

        /// <summary>
        /// Fills rect with the window's screen bounds. A Windows Forms window of this process is read
        /// from the form itself; any other handle goes to user32.
        /// </summary>
        public static bool GetWindowRect(IntPtr hWnd, ref Rect rect)
        {
            var control = System.Windows.Forms.Control.FromHandle(hWnd);
            if (control != null)
            {
                Rectangle b = control.Parent == null ? control.Bounds : control.Parent.RectangleToScreen(control.Bounds);
                rect = new Rect { Left = b.Left, Top = b.Top, Right = b.Right, Bottom = b.Bottom };
                return true;
            }
            return NativeGetWindowRect(hWnd, ref rect);
        }
    }
}
