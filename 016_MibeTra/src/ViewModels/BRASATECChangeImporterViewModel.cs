/*
 * Keeps a change-import task pane tied to the active Project document. Initialize records the
 * active project and passes it to the importer. When a different project's window is activated,
 * the handler rebinds both and sends the pane back to its intro page. CloseRequested lets the host
 * close the pane.
 */
using MSProjectUtilities;
using Prism.Events;
using Prism.Regions;
using TalteRo.ChangeTracking;
using System;

namespace MibeTra.ViewModels
{
  public partial class BRASATECChangeImporterViewModel : MSPEventsViewModelBase, ITaskPaneViewModel, IDisposable
  {
    /// <summary>
    /// Raised through OnCloseRequested when the newly active project contains inserted subprojects.
    /// </summary>
    public event EventHandler CloseRequested;

    // CONSTRUCTOR/////////////////////////////////////////////////////
    public BRASATECChangeImporterViewModel(IMSPHelper mspHelper, ISSIChangeImporter changeImporter, IRegionManager rm, IEventAggregator ea) :
      base(mspHelper)
    {
      _changeImporter = changeImporter;
      _rm = rm;
      _ea = ea;
    }

    public void Initialize()
	  {
      // The same reference is compared on later window activations, so Initialize must run before
      // those events arrive.
      _activePrj = _mspHelper.Application.ActiveProject;
      _changeImporter.ImportingProject = _activePrj;
      
      HookupEvents();
    }
    private void _prjEvents_WindowActivate(Microsoft.Office.Interop.MSProject.Window activatedWindow)
    {
      // Activating another window of the project already bound needs no rebinding or navigation.
      if (_mspHelper.Application.ActiveProject == _activePrj)
      {
        return;
      }

      if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
      {
        System.Windows.Forms.MessageBox.Show("Changes cannot be imported into a Project with inserted subprojects. The task pane will now close.", "BRASATEC Tools",
     System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
        OnCloseRequested();
      }

      // Returns the pane's region to its intro page, so the import restarts against the newly
      // active project.
      _rm.Regions["BRASATECChangeImporter"].RequestNavigate("ChangeImporterIntroPage");

      _activePrj = _mspHelper.Application.ActiveProject;
      _changeImporter.ImportingProject = _activePrj;
    }

    private void OnCloseRequested()
    {
      CloseRequested?.Invoke(this, EventArgs.Empty );
    }

    public void Dispose()
    {
      // Counterpart to the HookupEvents call made in Initialize.
      UnhookEvents();
    }


    ////////////////////////////////////////////////////////////////////

  }
}
