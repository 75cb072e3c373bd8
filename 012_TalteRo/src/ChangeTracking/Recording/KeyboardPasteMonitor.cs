/*
 * Watches key presses within the current application through an application-level MouseKeyHook
 * hook and turns Ctrl+V, Ctrl+C and Ctrl+X into paste, copy and cut events. Starting subscribes
 * once to the hook's KeyDown, and stopping or disposing unsubscribes and disposes that hook.
 */
using Gma.System.MouseKeyHook;
using System;
using System.Windows.Forms;

namespace TalteRo.ChangeTracking.Recording
{
    internal class KeyboardPasteMonitor: IDisposable
    {
        public event EventHandler KeyboardPasteDetected;
        public event EventHandler KeyboardCutDetected;
        public event EventHandler KeyboardCopyDetected;
        private IKeyboardMouseEvents _appHook;
        private bool _isWatching = false;
        public KeyboardPasteMonitor()
        {
            _isWatching = false;
        }
        internal void StartWatchingKeyboardPaste()
        {
            if (_isWatching)
            {
                return;
            }
            _appHook = Hook.AppEvents();
            _appHook.KeyDown += _appHook_KeyDown;

            _isWatching = true;
        }

        private void _appHook_KeyDown(object sender, KeyEventArgs e)
        {
            // Only Control is checked, so Ctrl+Shift+V or Ctrl+Alt+V also counts as a paste, and
            // at most one event fires per key press.
            if (e.Control && e.KeyCode == Keys.V)
            {
                KeyboardPasteDetected?.Invoke(this, EventArgs.Empty);
            }
            else if (e.Control && e.KeyCode == Keys.C)
            {
                KeyboardCopyDetected?.Invoke(this, EventArgs.Empty);
            }
            else if (e.Control && e.KeyCode == Keys.X)
            {
                KeyboardCutDetected?.Invoke(this, EventArgs.Empty);
            }
        }
        internal void StopWatchingKeyboardPaste()
        {
            if (!_isWatching)
            {
                return;
            }
            if (_appHook == null)
            {
                return;
            }
            // Clearing the flag lets a later start call create a fresh hook.
            _isWatching = false;
            _appHook.KeyDown -= _appHook_KeyDown;
            _appHook.Dispose();
        }
        public void Dispose()
        {
            StopWatchingKeyboardPaste();
        }
    }
}
