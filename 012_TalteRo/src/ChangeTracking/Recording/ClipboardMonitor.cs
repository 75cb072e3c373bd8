/*
 * Raises ClipboardUpdated once per burst of clipboard changes. StartMonitoringClipboard creates a
 * window handle and registers it with Windows as a clipboard format listener, and WndProc then
 * sees each WM_CLIPBOARDUPDATE message. A 100 ms WinForms timer folds rapid updates into a single
 * event. WndProc and the timer tick share the pending flag, and StopMonitoringClipboard or Dispose
 * unregisters the handle and drops any update still waiting.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace TalteRo.ChangeTracking.Recording
{
    public class ClipboardMonitor : NativeWindow, IDisposable
    {
        private const int WM_CLIPBOARDUPDATE = 0x031D;
        public event EventHandler ClipboardUpdated;
        private bool _isMonitoring = false;
        private bool _disposed = false;
        private readonly Timer _debounceTimer;
        private bool _pendingClipboardUpdate;
        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool AddClipboardFormatListener(IntPtr hwnd);

        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool RemoveClipboardFormatListener(IntPtr hwnd);

        public ClipboardMonitor()
        {
            _debounceTimer = new global::System.Windows.Forms.Timer();
            _debounceTimer.Interval = 100;
            _debounceTimer.Tick += DebounceTimer_Tick;
        }
        public void StartMonitoringClipboard()
        {
            if (_isMonitoring)
            {
                return;
            }

            this.CreateHandle(new CreateParams());
            if (!AddClipboardFormatListener(this.Handle))
            {
                DestroyHandle();
                // On failure the handle is destroyed first, so _isMonitoring stays false and a
                // later start call can retry.
                throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error());
            }
            _isMonitoring = true;
        }
        public void StopMonitoringClipboard()
        {
            if (!_isMonitoring)
            {
                return;
            }

            _debounceTimer.Stop();
            _pendingClipboardUpdate = false;

            // Unregistering has to come before DestroyHandle, because after that call the handle
            // reads as zero.
            if (this.Handle != IntPtr.Zero)
            {
                RemoveClipboardFormatListener(this.Handle);
            }

            this.DestroyHandle();
            _isMonitoring = false;
        }

        protected override void WndProc(ref global::System.Windows.Forms.Message m)
        {
            if (m.Msg == WM_CLIPBOARDUPDATE)
            {
                _pendingClipboardUpdate = true;
                _debounceTimer.Stop();
                // Restarting the timer delays the event until 100 ms pass with no further update,
                // so updates at 0, 30 and 60 ms give one event near 160 ms.
                _debounceTimer.Start();
            }

            base.WndProc(ref m);
        }

        private void DebounceTimer_Tick(object sender, EventArgs e)
        {
            _debounceTimer.Stop();

            if (_pendingClipboardUpdate)
            {
                _pendingClipboardUpdate = false;
                ClipboardUpdated?.Invoke(this, EventArgs.Empty);
            }
        }
        public void Dispose()
        {
            if (_disposed)
            {
                return;
            }

            StopMonitoringClipboard();
            _debounceTimer.Tick -= DebounceTimer_Tick;
            _debounceTimer.Dispose();

            _disposed = true;
        }
    }
}
