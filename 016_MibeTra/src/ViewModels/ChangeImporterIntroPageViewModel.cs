/*
 * The intro step points the importer at the host application's active project when it is built.
 * After the settings dialog closes with OK, it moves the shared region on to the browse page.
 */
using MSProjectUtilities;
using Prism.Regions;
using Prism.Services.Dialogs;
using TalteRo.ChangeTracking;

namespace MibeTra.ViewModels {
    public class ChangeImporterIntroPageViewModel : BRASATECChangeImporterViewModelBase, INavigationAware {
        public ChangeImporterIntroPageViewModel(IMSPHelper mspHelper, ISSIChangeImporter changeImporter, IRegionManager regionManager) : base(mspHelper, regionManager, changeImporter) {
            _closeSettingsAfterSave = true;
            _changeImporter.ImportingProject = mspHelper.Application.ActiveProject;
        }
        protected override void AfterSettingsClosed(IDialogResult res) {
            // The base handling of the dialog result runs before any navigation.
            base.AfterSettingsClosed(res);
            // Any other result, such as a cancel, keeps the wizard on the intro page.
            if(res.Result == ButtonResult.OK) {
                    _regionManager.Regions["BRASATECChangeImporter"].RequestNavigate("ChangeImporterBrowsePage");
            }
        }
        public bool IsNavigationTarget(NavigationContext navigationContext) {
            return true;
        }
        public void OnNavigatedFrom(NavigationContext navigationContext) {
        }
        public void OnNavigatedTo(NavigationContext navigationContext) {
        }
    }
}
