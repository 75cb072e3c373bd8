/*
 * Finds the native window that belongs to a Project window so it can be used as a raw handle or as
 * an IWin32Window. Both lookups go through the open windows and keep the first one that is owned
 * by the current process and whose title equals the application caption. When none match, they
 * fall back to the current process's main window. GetApplication supplies that caption and
 * recovers a Project application even when the window's own reference fails.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;

using MSP = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public static class MSPWindowExtensions
    {
        #region Window extensions
        /// <summary>
        /// Returns the Windows handle to this MSP Window. 
        /// </summary>
        /// <param name="PrjWindow">A Microsoft.Office.Interop.MSProject.Window object.</param>
        /// <returns>The handle to the Microsoft.Office.Interop.MSProject.Window object. If not found, returns most general window that Project lives in.</returns>
        public static IntPtr Handle(this MSP.Window PrjWindow)
        {
            var PrjCaption = PrjWindow.GetApplication().Caption;
            // Because the process id is compared with the current process, a Project instance
            // running in another process is never matched.
            int PrjProcess = Process.GetCurrentProcess().Id;
            uint OpenProject_ProcessID = 0;
            IntPtr hWnd;
            var dict = OpenWindowGetter.GetOpenWindows();

            foreach (KeyValuePair<IntPtr, string> win in dict)
            {
                hWnd = win.Key;
                string OpenProject_Title = win.Value;

                OpenWindowGetter.GetWindowThreadProcessId(hWnd, out OpenProject_ProcessID);
                // Both the process and the exact caption must match. If several windows qualify,
                // the first one in the dictionary's enumeration order wins.
                if (OpenProject_ProcessID == PrjProcess
                    && OpenProject_Title == PrjCaption)
                {
                    hWnd = new MSPWindow(hWnd.ToInt32()).Handle;
                    return hWnd;
                }
            }

            // This is reached when no window matched, for example when the dictionary is empty or
            // no title equals the caption. The process main window is used instead.
            return new MSPWindow(System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle.ToInt32()).Handle;
        }

        /// <summary>
        /// Returns an IWin32Window representation of this Microsoft Project Window, or for the project application if it cannot find the Window.
        /// </summary>
        /// <param name="PrjWindow">A Microsoft.Office.Interop.MSProject.Window object.</param>
        /// <returns>An IWin32Window handle object.</returns>
        public static IWin32Window Win32Window(this MSP.Window PrjWindow)
        {
            var PrjCaption = PrjWindow.GetApplication().Caption;
            int PrjProcess = Process.GetCurrentProcess().Id;
            uint OpenProject_ProcessID = 0;
            IntPtr hWnd;
            var dict = OpenWindowGetter.GetOpenWindows();

            foreach (KeyValuePair<IntPtr, string> win in dict)
            {
                hWnd = win.Key;
                string OpenProject_Title = win.Value;

                OpenWindowGetter.GetWindowThreadProcessId(hWnd, out OpenProject_ProcessID);
                if (OpenProject_ProcessID == PrjProcess
                    && OpenProject_Title == PrjCaption)
                {
                    return new MSPWindow(hWnd.ToInt32());
                }
            }

            hWnd = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;
            return new MSPWindow(hWnd.ToInt32());
        }

        public static MSP.Application GetApplication(this MSP.Window pjThing)
        {
            MSP.Application pjApp;

            try
            {
                // Any exception from this property is swallowed and treated like a null result, so
                // both cases reach the fallback below.
                pjApp = pjThing.Application;
            }
            catch (Exception)
            {
                pjApp = null;
            }

            if (pjApp == null)
            {
                pjApp = MSPApplicationUtilities.GetMSPProjectApplication();
            }

            return pjApp;
        }
        #endregion
    }
}
