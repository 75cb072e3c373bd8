/*
 * Static helpers that resolve view types by name and open Prism dialogs placed relative to the
 * active window reported by IMSPApp. The centered variant passes that window's handle to the
 * custom ISSIDialogService. The offset variant shows the dialog through the plain IDialogService,
 * then finds the active WPF window, makes it owned by the host window and moves it. Both use a new
 * parameter object when none is given, and the modal flag picks between a non-modal and a modal
 * call.
 */
using MSProjectUtilities;
using Prism.Ioc;
using Prism.Services.Dialogs;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Interop;

namespace MibeTra.Views
{
    /// <summary>
    /// Helper static class used to aid view switching and view name lookup.
    /// </summary>
    public static class ViewHelper
    {
        /// <summary>
        /// Looks the name up in this assembly's MibeTra.Views namespace and returns null when no
        /// such type exists.
        /// </summary>
        public static Type GetViewType(string name)
        {
            // A name without an assembly is searched in the calling assembly and the core library;
            // for example "Subtasks.SubtasksToolHorizontal" resolves to
            // MibeTra.Views.Subtasks.SubtasksToolHorizontal.
            return Type.GetType("MibeTra.Views." + name);
        }
        /// <summary>
        /// Shows dialog centered on current window
        /// </summary>
        /// <param name="dialogName"></param>
        /// <param name="dialogParameters"></param>
        /// <param name="callback"></param>
        /// <param name="modal"></param>
        public static void ShowDialogWindowCenter(string dialogName
            , IDialogParameters dialogParameters = null
            , Action<IDialogResult> callback = null
            , bool modal = false)
        {
            var _container = ContainerLocator.Container;
            var _dialogService = _container.Resolve<IDialogService>();
            var _mspApp = _container.Resolve<IMSPApp>();
            // This is a direct cast, so the registered dialog service must implement
            // ISSIDialogService or an InvalidCastException is thrown.
            var _service = (ISSIDialogService)_dialogService;
            if (dialogParameters is null) dialogParameters = new DialogParameters(string.Empty);

            IntPtr _handle = _mspApp.Application.ActiveWindow.Handle();
            if (!modal)
            {
                _service.ShowCentered(dialogName, dialogParameters, callback, windowHandle: _handle);
            }
            else
            {
                _service.ShowDialogCentered(dialogName, dialogParameters, callback, windowHandle: _handle);
            }
        }
        /// <summary>
        ///  Shows dialog offset from center on current window by setting the entire dialog 
        ///  to a percentage of original window location
        /// </summary>
        /// <param name="dialogName"></param>
        /// <param name="offsetPercentage"></param>
        /// <param name="dialogParameters"></param>
        /// <param name="callback"></param>
        /// <param name="modal"></param>
        public static void ShowDialogWindowOffsetCenter(string dialogName
            , double offsetPercentage
            , IDialogParameters dialogParameters = null
            , Action<IDialogResult> callback = null, bool modal = false)
        {
            var _container = ContainerLocator.Container;
            var _dialogService = _container.Resolve<IDialogService>();
            if (dialogParameters is null) dialogParameters = new DialogParameters(string.Empty);

            if (!modal)
            {
                _dialogService.Show(dialogName, dialogParameters, callback, "DialogShell");
                // The first active window of the application is taken as the dialog just shown; if
                // no window is active, the dialog keeps its default position.
                var _dialog = Application.Current.Windows.Cast<Window>().Where(w =>
                {
                    return w.IsActive == true;
                }).FirstOrDefault();

                if (_dialog is object)
                {
                    WindowInteropHelper _helper = new WindowInteropHelper(_dialog);
                    IntPtr _handle = _container.Resolve<IMSPApp>().Application.ActiveWindow.Handle();
                    _helper.Owner = _handle;
                    CyraVik.Common.Extensions.Rect _schedWindowSize = new CyraVik.Common.Extensions.Rect();
                    // GetWindowRect gives the host window in device pixels, and dividing by
                    // DpiX/96 converts them to WPF units; at 144 DPI, for example, a top of 150
                    // and a bottom of 1050 become 100 and 700.
                    WindowHelper.GetWindowRect(_handle, ref _schedWindowSize);
                    double scalingFactor = System.Drawing.Graphics
                        .FromHwnd(_handle).DpiX / 96;


                    // This turns the offset into a scale factor, so 0.1 becomes 0.9, and an offset
                    // of 1 or more throws.
                    offsetPercentage = 1 - offsetPercentage;
                    if (offsetPercentage <= 0) throw new Exception("offsetPercentage must be " +
                        "greater than 0");
                    _dialog.Top = ((_schedWindowSize.Top / scalingFactor) +
                        (_schedWindowSize.Bottom / scalingFactor)) * 0.5
                        - _dialog.Height * 0.5;
                    // Scaling the centered coordinate moves the dialog toward the screen origin; a
                    // centered top of 300 (midpoint 400 minus half of a 200-high dialog) becomes
                    // 270 at offset 0.1.
                    _dialog.Top *= offsetPercentage;
                    _dialog.Left = ((_schedWindowSize.Left / scalingFactor) +
                        (_schedWindowSize.Right / scalingFactor)) * 0.5
                        - _dialog.Width * 0.5;
                    _dialog.Left *= offsetPercentage;
                    _dialog.Activate();
                }
            }
            else
            {
                // The modal path calls ShowDialog and applies no repositioning.
                _dialogService.ShowDialog(dialogName, dialogParameters, callback, "DialogShell");
            }
        }
    }
}
