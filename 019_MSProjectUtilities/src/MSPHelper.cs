/*
 * Bundles an optimizer, a multi-project helper, a server helper and a field helper behind one
 * object, and takes the Project application from the optimizer so that the bundle and the
 * optimizer share one application reference. Disposing clears that reference and then disposes
 * each helper in turn.
 */
using System;
using MSP = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.ProjectServer;
using MSProjectUtilities;

namespace MSProjectUtilities
{
    public class MSPHelper : IMSPHelper, IDisposable
    {
        public MSP.Application Application { get; private set; }
        public IMSPOptimizer Optimizer { get; private set; }
        public IMSPIntegratedProjectHelper MultiProject { get; private set; }
        public IProjectServerHelper ProjectServer { get; private set; }
        public IMSPFieldHelper Fields { get; private set; }

        public MSPHelper(IMSPOptimizer optimizer, IMSPIntegratedProjectHelper multiProjectHelper, IProjectServerHelper projectServerhelper, IMSPFieldHelper fieldHelper)
        {
            // A null optimizer throws here, before any helper is stored.
            this.Application = optimizer.Application;
            this.Optimizer = optimizer;
            MultiProject = multiProjectHelper;
            ProjectServer = projectServerhelper;
            Fields = fieldHelper;
        }

        public void SelectTask(MSP.Task t)
        {
            t.Select(MultiProject, false);
        }

        public void Dispose()
        {
            // Only this bundle's reference is cleared, and the helpers then release their own
            // state.
            this.Application = null;
            Fields.Dispose();
            MultiProject.Dispose();
            ProjectServer.Dispose();
            Optimizer.Dispose();
        }
    }
}
