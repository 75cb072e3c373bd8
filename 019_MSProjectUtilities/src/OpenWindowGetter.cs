using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

/// <summary>
/// Collects visible, titled top-level windows keyed by handle. The shell window and windows with an
/// empty title are left out, so the result can be empty.
/// </summary>
internal static class OpenWindowGetter
{
    /// <summary>
    /// Returns a dictionary that contains the handle and title of all the open windows.
    /// </summary>
    /// <returns>A dictionary that contains the handle and title of all the open windows.</returns>
    public static IDictionary<IntPtr, string> GetOpenWindows()
    {
        IntPtr shellWindow = GetShellWindow();
        Dictionary<IntPtr, string> windows = new Dictionary<IntPtr, string>();

        // The callback returns true on every path, so enumeration never stops early. Skipping a
        // window just means moving on to the next one.
        EnumWindows(delegate (IntPtr hWnd, int lParam)
        {
            if (hWnd == shellWindow) return true;
            if (!IsWindowVisible(hWnd)) return true;

            int length = GetWindowTextLength(hWnd);
            if (length == 0) return true;

            StringBuilder builder = new StringBuilder(length);
            // nMaxCount includes the terminating null, so passing length + 1 lets the whole title
            // fit. The builder grows past its initial capacity if needed.
            GetWindowText(hWnd, builder, length + 1);

            windows[hWnd] = builder.ToString();
            return true;

        }, 0);

        return windows;
    }

    private delegate bool EnumWindowsProc(IntPtr hWnd, int lParam);

    [DllImport("USER32.DLL")]
    private static extern bool EnumWindows(EnumWindowsProc enumFunc, int lParam);

    [DllImport("USER32.DLL")]
    private static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);

    [DllImport("USER32.DLL")]
    private static extern int GetWindowTextLength(IntPtr hWnd);

    [DllImport("USER32.DLL")]
    private static extern bool IsWindowVisible(IntPtr hWnd);

    [DllImport("USER32.DLL")]
    private static extern IntPtr GetShellWindow();

    [DllImport("user32.dll", SetLastError = true)]
    public static extern UInt32 GetWindowThreadProcessId(IntPtr hWnd, out UInt32 processId);
}

/// <summary>Represents an interop window, to be used for owning windows or controls using classes that use HWND representation.</summary>
/// <remarks> This is the way to use an interop-hwnd as a owenr window.</remarks>
/// <example><code>
/// var hwnd = msProject.ActiveWindow.Hwnd;
/// window.ShowDialog(new MSPWindow(hwnd)); // window will always show on top of msProject.
/// </code></example>
public class MSPWindow : IWin32Window
{
    /// <summary>Inits the win32-window with the interop-hwnd instance.</summary>
    public MSPWindow()
    {
    }

    /// <summary>Inits the win32-window with an interop-hwnd.</summary>
    public MSPWindow(int _intHandle)
    {
        // The int handle from the host is widened to IntPtr. The parameterless constructor leaves
        // Handle as IntPtr.Zero until it is set.
        Handle = new IntPtr(_intHandle);
    }

    #region IWin32Window Members

    /// <summary>Gets/sets a win32-hwnd that represents this window for the windows-framework.</summary>
    public IntPtr Handle { get; set; }

    #endregion
}
