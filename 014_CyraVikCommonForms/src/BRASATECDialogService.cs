using CyraVik.Common.Extensions;
using Prism.Ioc;
using Prism.Services.Dialogs;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Threading;
using Rect = CyraVik.Common.Extensions.Rect;

namespace CyraVik.Common.Forms
{
    /// <summary>
    /// Dialog service that can show a dialog centred in a host window given by its handle.
    /// </summary>
    public interface ISSIDialogService : IDialogService
    {
        void ShowCentered(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName = null, IntPtr windowHandle = default(IntPtr));

        void ShowDialogCentered(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName = null, IntPtr windowHandle = default(IntPtr));
    }

    public class BRASATECDialogService : DialogService, ISSIDialogService
    {
        public BRASATECDialogService(IContainerExtension containerExtension) : base(containerExtension) { }

        public void ShowCentered(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName = null, IntPtr windowHandle = default(IntPtr))
        {
            CenterNextWindowIn(windowHandle);
            Show(name, parameters, callback, windowName);
        }

        public void ShowDialogCentered(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName = null, IntPtr windowHandle = default(IntPtr))
        {
            CenterNextWindowIn(windowHandle);
            ShowDialog(name, parameters, callback, windowName);
        }

        /// <summary>
        /// Queued on the dispatcher, so it runs once the dialog window is up (a modal dialog runs the
        /// dispatcher while it is open). A zero handle leaves the placement to the dialog service.
        /// </summary>
        static void CenterNextWindowIn(IntPtr parentHandle)
        {
            if (parentHandle != IntPtr.Zero)
                Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Loaded, new Action(() => CenterActiveWindowIn(parentHandle)));
        }

        static void CenterActiveWindowIn(IntPtr parentHandle)
        {
            var dialog = System.Windows.Application.Current?.Windows.Cast<Window>().FirstOrDefault(w => w.IsActive);
            if (dialog == null)
                return;

            new WindowInteropHelper(dialog).Owner = parentHandle;
            var parentRect = new Rect();
            WindowHelper.GetWindowRect(parentHandle, ref parentRect);
            // Device pixels over the DPI scale give WPF units.
            var scale = System.Drawing.Graphics.FromHwnd(parentHandle).DpiX / 96.0;
            dialog.Top = (parentRect.Top + parentRect.Bottom) / scale * 0.5 - dialog.ActualHeight * 0.5;
            dialog.Left = (parentRect.Left + parentRect.Right) / scale * 0.5 - dialog.ActualWidth * 0.5;
        }
    }
}
