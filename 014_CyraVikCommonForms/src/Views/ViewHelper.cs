/*
 * Opens Prism dialogs in the "DialogShell" window relative to a parent handle, either letting the
 * dialog service center them or moving the active window to a scaled center afterwards.
 */
using Prism.Ioc;
using Prism.Services.Dialogs;
using CyraVik.Common.Extensions;
using System;
using System.Drawing;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using Rect = CyraVik.Common.Extensions.Rect;

namespace CyraVik.Common.Forms.Views
{
    public static class ViewHelper
    {
        public static void ShowDialogWindowCenter(IntPtr ParentWindowHandle, string DialogName, IDialogParameters dialogParameters = null, Action<IDialogResult> callback = null, bool modal = false)
        {
            // The cast assumes the registered IDialogService also implements ISSIDialogService;
            // otherwise it throws InvalidCastException.
            var dialogService = (ISSIDialogService)ContainerLocator.Container.Resolve<Prism.Services.Dialogs.IDialogService>();

            // A null parameter set is replaced with a new DialogParameters so the service always
            // receives an instance.
            if (dialogParameters == null)
                dialogParameters = new DialogParameters(string.Empty);

            if (!modal)
            {
                dialogService.ShowCentered(DialogName, dialogParameters, callback, "DialogShell", ParentWindowHandle);
            }
            else
            {
                dialogService.ShowDialogCentered(DialogName, dialogParameters, callback, "DialogShell", ParentWindowHandle);
            }

        }
        public static void ShowDialogWindowOffsetCenter(IntPtr ParentWindowHandle, string DialogName, double offsetPercentage, IDialogParameters dialogParameters = null, Action<IDialogResult> callback = null, bool modal = false)
        {
            var dialogService = ContainerLocator.Container.Resolve<Prism.Services.Dialogs.IDialogService>();

            if (dialogParameters == null)
                dialogParameters = new DialogParameters(string.Empty);

            if (!modal)
            {
                dialogService?.Show(DialogName, dialogParameters, callback, "DialogShell");
                // Show does not block, so the new dialog is assumed to be the active window here.
                CenterActiveWindowWithOffset(ParentWindowHandle, offsetPercentage);
            }
            else
            {
                // ShowDialog blocks until closed, so the reposition is queued first at
                // ApplicationIdle, running after the dialog appears.
                Application.Current.Dispatcher.BeginInvoke(new Action(() => CenterActiveWindowWithOffset(ParentWindowHandle, offsetPercentage)), DispatcherPriority.ApplicationIdle);
                dialogService?.ShowDialog(DialogName, dialogParameters, callback, "DialogShell");
            }
        }

        private static void CenterActiveWindowWithOffset(IntPtr ParentWindowHandle, double offsetPercentage)
        {
            var lastActiveWindow = Application.Current.Windows.Cast<Window>().Where(w => w.IsActive).FirstOrDefault();

            if (lastActiveWindow != null)
            {
                Rect ParentWindowRect = new Rect();
                WindowHelper.GetWindowRect(ParentWindowHandle, ref ParentWindowRect);

                // Scale factor from device pixels to WPF units, e.g. 144 DPI gives 1.5, used to
                // divide every rectangle edge.
                var ParentWindowDPI = Graphics.FromHwnd(ParentWindowHandle).DpiX / 96.0;

                // The offset becomes a multiplier: 0.2 turns into 0.8, and any offset of 1 or more
                // gives a non-positive value and throws.
                offsetPercentage = 1 - offsetPercentage;

                if (offsetPercentage <= 0)
                    throw new Exception("offsetPercentage must be greater than 0");

                // Example at scale 1 with parent edges 100 and 900 and a 400-wide window: Left =
                // 500 - 200 = 300, then 300 × 0.8 = 240 for a 0.2 offset.
                lastActiveWindow.Top = (ParentWindowRect.Top / ParentWindowDPI + ParentWindowRect.Bottom / ParentWindowDPI) * 0.5 - lastActiveWindow.Height * 0.5;
                lastActiveWindow.Top *= offsetPercentage;
                lastActiveWindow.Left = (ParentWindowRect.Left / ParentWindowDPI + ParentWindowRect.Right / ParentWindowDPI) * 0.5 - lastActiveWindow.Width * 0.5;
                lastActiveWindow.Left *= offsetPercentage;
                lastActiveWindow.Activate();
            }
        }
    }
}
