using Excel = Microsoft.Office.Interop.Excel;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Search.Query;
using Microsoft.ProjectServer.Client;

using System;
using MSProjectUtilities.Enums;
using MSProjectUtilities.Fields;
using System.Windows;
using Ssp = Microsoft.SharePoint.Client.Search.Query;
using Projsvr = Microsoft.ProjectServer.Client;
using Spcsvc = Microsoft.SharePoint.Client;
using Sspws = MSProjectUtilities.Sspws;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.ProjectServer;
using MSProjectUtilities.Models;
using MSProjectUtilities.ViewModels;
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
  public interface IMSPOptimizer : IDisposable
  {
    Application Application { get; }

    /// <summary>
    /// Call before bulk changes and pair with OptimizeEnd, which is expected to restore the saved
    /// states.
    /// </summary>
    void OptimizeStart(bool DisableAlerts = false);
    void OptimizeEnd();

    /// <summary>
    /// Calculation mode captured when optimizing started.
    /// </summary>
    PjCalculation OriginalCalculationState { get; }
    bool OriginalAlertsStatus { get; }
  }
}
