/*
 * Wraps a raw window handle so WinForms code can use it as an IWin32Window.
 */
namespace CyraVik.MSExcel.Utilities
{
    using System;
    using System.Windows.Forms;

    public class ExcelWindow : IWin32Window
    {
        public IntPtr Handle { get; set; }
    }
}
