/*
 * Shared base for change-importer view models. It provides a command that opens the import
 * settings dialog, which is disabled while IsBusy is true, and a helper that ranks tracked changes
 * by type. Derived classes receive the dialog's result by overriding AfterSettingsClosed.
 */
using MSProjectUtilities;
using Prism.Regions;
using TalteRo.ChangeTracking;
using Prism.Commands;
using MibeTra.Views;
using Prism.Services.Dialogs;
using TalteRo.ChangeTracking.Tasks;
using TalteRo.ChangeTracking.Assignments;
using Prism.Events;
using MibeTra.Events;

namespace MibeTra.ViewModels
{
  public abstract partial class BRASATECChangeImporterViewModelBase : MSProjectViewModelBase
  {
    protected BRASATECChangeImporterViewModelBase(IMSPHelper mspHelper,
      IRegionManager regionManager, ISSIChangeImporter changeImporter) :
      base(mspHelper)
    {
      _regionManager = regionManager;
      _changeImporter = changeImporter;
      // Starts false and is forwarded to the settings dialog as its CloseOnSave parameter.
      _closeSettingsAfterSave = false;

      // ObservesProperty re-queries CanExecute whenever IsBusy raises PropertyChanged, so the
      // command enables and disables with it. This call is also the property's first access, which
      // creates the command.
      OpenChangeImportSettingsCommand.ObservesProperty(() => IsBusy);
    }

    public DelegateCommand OpenChangeImportSettingsCommand
    {
      get
      {
        return _openChangeImportSettingsCommand ?? (_openChangeImportSettingsCommand = new DelegateCommand(
        () => ExecuteOpenChangeImportSettingsCommand(),
        () => CanExecuteOpenChangeImportSettingsCommand()));
      }
    }

    private void ExecuteOpenChangeImportSettingsCommand()
    {
      DialogParameters p = new DialogParameters();
      p.Add("CloseOnSave", _closeSettingsAfterSave);
      ViewHelper.ShowDialogWindowCenter("ChangeImporterOptions", p, (res) => { AfterSettingsClosed(res); },
         true);
    }

    /// <summary>
    /// Added tasks rank 0 and every other change type ranks 1, so an ascending sort puts task
    /// additions first. The test is an exact type match, so a subclass of AddedPrjTask ranks 1.
    /// </summary>
    protected int GetChangeTypeRank(IAcceptableTrackedChange x)
    {
      int rank;
      if (x.GetType() == typeof(AddedPrjTask))
      {
        rank = 0;
      }
      else
      {
        rank = 1;
      }
      return rank;
    }

    private bool CanExecuteOpenChangeImportSettingsCommand()
    {
      return !IsBusy;
    }

    /// <summary>
    /// Does nothing by default; it is called with the dialog result when the settings window
    /// closes.
    /// </summary>
    protected virtual void AfterSettingsClosed(IDialogResult res)
    {
      
    }

    

  }

}
