/*
 * Bundles the Project application with optimizer, multi-project, Project Server and field helpers
 * behind one disposable interface, so callers reach each service through a single object.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Models;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.ProjectServer;
using System;
using Excel = Microsoft.Office.Interop.Excel;
using Projsvr = Microsoft.ProjectServer.Client;
using Spcsvc = Microsoft.SharePoint.Client;

namespace MSProjectUtilities
{
  public interface IMSPHelper : IDisposable
  {
    Application Application { get; }
    IMSPOptimizer Optimizer { get; }
    IMSPIntegratedProjectHelper MultiProject { get; }
    IProjectServerHelper ProjectServer { get; }
    IMSPFieldHelper Fields { get; }
  }
}
