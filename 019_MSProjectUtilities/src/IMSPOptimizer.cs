/*
 * Declares a disposable object tied to a Project application, with paired OptimizeStart and
 * OptimizeEnd calls and read-only access to a calculation mode and an alerts flag recorded as
 * originals.
 */
using Excel = Microsoft.Office.Interop.Excel;
using Microsoft.SharePoint.Client;
using Microsoft.ProjectServer.Client;

using System;
using MSProjectUtilities.Fields;
using System.Windows;
using Projsvr = Microsoft.ProjectServer.Client;
using Spcsvc = Microsoft.SharePoint.Client;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.ProjectServer;
using MSProjectUtilities.Models;
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
  public interface IMSPOptimizer : IDisposable
  {
    Microsoft.Office.Interop.MSProject.Application Application { get; }

    /// <summary>
    /// DisableAlerts defaults to false, so alerts are left alone unless a caller passes true.
    /// </summary>
    void OptimizeStart(bool DisableAlerts = false);
    void OptimizeEnd();

    PjCalculation OriginalCalculationState { get; }
    bool OriginalAlertsStatus { get; }
  }
}
