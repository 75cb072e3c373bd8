using System;
using System.IO;
using CyraVik.Common;
using CyraVik.Common.Application;
using JalviLio.Utilities;

namespace JalviLio
{
    public partial class ThisAddIn
    {
        public XlBootstrapper Boostrapper { get; private set; }

        public IAldeTix BRASATECApp => Boostrapper.BRASATECApp;

        public BRASATECExcelVBA VBAMacros { get; private set; }

        private void ThisAddIn_Startup(object sender, System.EventArgs e)
        {
            // As the PowerPoint add-in starts: the WPF application and its resources come first, then the
            // bootstrapper, which sets BRASATECApp, whose install directory the macro runner reads.
            RunWhereWPFIsPresent(() =>
            {
                BRASATECBoostrapper.StartupBRASATEC_WPFApplication();
                BRASATECBoostrapper.LoadResourceDictionaries();
            });
            Boostrapper = new XlBootstrapper();
            Boostrapper.Run();
            VBAMacros = new BRASATECExcelVBA();
            // Welcome form when there is no key, update check when one is due.
            RunWhereWPFIsPresent(() => Boostrapper.PerformFirstTimeOpeningOperations(new IntPtr(Application.Hwnd)));
        }

        private void ThisAddIn_Shutdown(object sender, System.EventArgs e)
        {
            RunWhereWPFIsPresent(() => Boostrapper?.ShutdownBRASATEC_WPFApplication());
        }

        /// <summary>
        /// Where PresentationFramework is missing (Mono) the add-in runs without its WPF windows.
        /// </summary>
        private static void RunWhereWPFIsPresent(Action step)
        {
            try { step(); }
            catch (Exception e) when (e is FileNotFoundException || e is TypeLoadException) { }
        }

        #region VSTO generated code

        private void InternalStartup()
        {
            this.Startup += new System.EventHandler(ThisAddIn_Startup);
            this.Shutdown += new System.EventHandler(ThisAddIn_Shutdown);
        }

        #endregion
    }
}
