using System;
using MSP = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    /// <summary>
    /// Holds a reference to the Project application for callers; it does not create or own the
    /// application.
    /// </summary>
    public class MSPApp : IMSPApp, IDisposable
    {
        /// <summary>
        /// This is the current Microsoft Project application, which allows us to do things or get information out of the application.
        /// </summary>
        public MSP.Application Application { get; private set; }

        public MSPApp(MSP.Application prjApp)
        {
            this.Application = prjApp;
        }

        public void Dispose()
        {
            // Only drops the reference; the application itself stays running.
            this.Application = null;
        }
    }
}
