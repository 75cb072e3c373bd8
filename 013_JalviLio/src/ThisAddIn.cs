using System;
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
            BRASATECBoostrapper.RunWhereWPFIsPresent(() =>
            {
                BRASATECBoostrapper.StartupBRASATEC_WPFApplication();
                BRASATECBoostrapper.LoadResourceDictionaries();
            });
            Boostrapper = new XlBootstrapper();
            Boostrapper.Run();
            VBAMacros = new BRASATECExcelVBA();
            // Welcome form when there is no key, update check when one is due.
            BRASATECBoostrapper.RunWhereWPFIsPresent(() => Boostrapper.PerformFirstTimeOpeningOperations(new IntPtr(Application.Hwnd)));
        }

        private void ThisAddIn_Shutdown(object sender, System.EventArgs e)
        {
            BRASATECBoostrapper.RunWhereWPFIsPresent(() => Boostrapper?.ShutdownBRASATEC_WPFApplication());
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
