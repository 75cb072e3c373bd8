/*
 * Shows a WinForms form or a WPF window centred over a parent window identified by handle. Each
 * overload reads the parent's rectangle through WindowHelper.GetWindowRect. The WPF path divides
 * that rectangle by a DPI scale from GetGraphicsScale to turn pixels into WPF units before placing
 * the window.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Interop;

namespace CyraVik.Common.Extensions
{
    public static class WindowExtension
    {
        public static void ShowCenteredIn(this System.Windows.Forms.Form Form, ref System.Windows.Forms.IWin32Window parent, bool modal = false)
        {
            Rect Rect = new Rect();
            WindowHelper.GetWindowRect(parent.Handle, ref Rect);

            // Prepare the display position
            Form.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            var Scale = GetGraphicsScale(parent.Handle);
            // Parent bounds share the form location's pixel units, so half the form size is subtracted.
            // Example: parent 0..1920 wide at 144 DPI gives centre 960, so a 400-wide
            // form lands at x 760.
            Form.Location = new System.Drawing.Point((int)((Rect.Left + Rect.Right) * 0.5 - Form.Width * 0.5), (int)((Rect.Top + Rect.Bottom) * 0.5 - Form.Height * 0.5));

            // Show it
            if (modal)
                Form.ShowDialog(parent);
            else
                Form.Show(parent);
        }

        public static void ShowCenteredIn(this System.Windows.Window Form, IntPtr ParentHandle, bool modal = false)
        {
            // Set the parent
            WindowInteropHelper wih = new WindowInteropHelper(Form);
            // Setting the owner through the native handle ties the WPF window to a parent that may
            // not be a WPF window.
            wih.Owner = ParentHandle;

            // Show
            if (modal)
            {
                // Modal windows are centred on the screen, not on the parent rectangle.
                Form.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                Form.ShowDialog();
            }
            else
            {
                Form.WindowStartupLocation = WindowStartupLocation.Manual;

                Rect Rect = new Rect();
                WindowHelper.GetWindowRect(ParentHandle, ref Rect);

                var Scale = GetGraphicsScale(ParentHandle);

                // Top and Left are set after Show, dividing the parent's pixel bounds by Scale.
                // Example: parent 0..1920 at scale 1.5 gives centre 640, so a 400-wide window gets
                // Left 440.
                Form.Show();
                Form.Top = (Rect.Top / Scale + Rect.Bottom / Scale) * 0.5 - Form.Height * 0.5;
                Form.Left = (Rect.Left / Scale + Rect.Right / Scale) * 0.5 - Form.Width * 0.5;
            }
        }

        /// <summary>
        /// Returns horizontal DPI over 96, so 144 DPI gives 1.5. It falls back to 1.0 when no
        /// Graphics is obtained or creating one throws.
        /// </summary>
        private static double GetGraphicsScale(IntPtr handle)
        {
            var Scale = 1.0;
            try
            {
                var graphics = Graphics.FromHwnd(handle);

                // Derive the scale from the window's horizontal DPI
                if (graphics != null)
                    Scale = graphics.DpiX / 96.0f;
            }
            catch (Exception)
            {
                Scale = 1.0;
            }
            return Scale;
        }
    }
}
