/*
 * Detects whether Excel is editing a cell, and commits that edit by bringing Excel to the front
 * and sending an Enter keystroke.
 */
namespace CyraVik.MSExcel.Utilities.Extensions
{
    using Microsoft.Office.Interop.Excel;

    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    public static class ApplicationExtensions
    {
        [DllImport("User32.dll")]
        public static extern int SetForegroundWindow(int hWnd);

        public static Boolean IsInEditMode(this Microsoft.Office.Interop.Excel.Application? xlApp)
        {
            if (xlApp == null)
                return false;

            try
            {
                // If Goto succeeds, Excel accepted the call and is not editing, so any failure is
                // classified below.
                xlApp!.Goto("###");
                return false;
            }
            catch (Exception err)
            {
                // Only errors whose message starts with "Exception" count as edit mode; any other
                // failure returns false.
                if (err.Message.StartsWith("Exception"))
                    return true;
                
                return false;
            }
        }

        public static void ExitEditMode(this Microsoft.Office.Interop.Excel.Application? xlApp)
        {
            // Captured before Enter is sent, because Enter moves the selection; it is reselected
            // at the end.
            var activeRange = xlApp.ActiveCell;

            SetForegroundWindow(xlApp!.Hwnd);
            xlApp?.ActiveWindow.Activate();
            // Processes queued messages so Enter reaches the newly activated Excel window.
            SendKeys.Flush();
            SendKeys.SendWait("{ENTER}");

            activeRange.Select();
        }
    }
}
