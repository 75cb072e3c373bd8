/*
 * Builds an ExcelWindow from the active Excel window's handle, or returns null when no application
 * is given.
 */
namespace CyraVik.MSExcel.Utilities.Extensions
{
    using System;

    public static class WindowExtensions
    { 
        public static ExcelWindow? CurrentExcelWindow(this Microsoft.Office.Interop.Excel.Application? xlApp)
        {
            return (xlApp == null) ? null : new ExcelWindow { Handle = new IntPtr(xlApp!.ActiveWindow.Hwnd) };
        }
    }
}
