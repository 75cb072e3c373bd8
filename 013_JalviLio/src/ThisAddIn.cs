using CyraVik.Common;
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
            // The bootstrapper sets BRASATECApp, whose install directory the macro runner reads.
            Boostrapper = new XlBootstrapper();
            Boostrapper.Run();
            VBAMacros = new BRASATECExcelVBA();
        }

        #region VSTO generated code

        private void InternalStartup()
        {
            this.Startup += new System.EventHandler(ThisAddIn_Startup);
        }

        #endregion
    }
}
