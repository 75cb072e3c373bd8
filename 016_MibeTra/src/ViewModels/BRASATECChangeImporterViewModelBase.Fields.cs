/*
 * Protected state for derived importer view models: the importer, region manager, settings-open
 * command and a close-after-save flag.
 */
using Prism.Regions;
using TalteRo.ChangeTracking;
using Prism.Commands;

namespace MibeTra.ViewModels
{
    public partial class BRASATECChangeImporterViewModelBase
    {
        protected ISSIChangeImporter _changeImporter;
        protected bool _closeSettingsAfterSave;
        protected DelegateCommand _openChangeImportSettingsCommand;
        protected IRegionManager _regionManager;
    }
}
