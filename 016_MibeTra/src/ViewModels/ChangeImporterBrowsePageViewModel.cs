/*
 * The browse step of a change-import wizard turns a dropped file into importable changes and
 * passes them on to the summary page. OnFileDrop hands the dropped path to the inherited
 * DeserializeTCSFile. AcceptImportableChanges overrides a base hook and navigates the shared
 * "BRASATECChangeImporter" region to the summary page, with the changes as a navigation parameter.
 */
using MSProjectUtilities;
using Prism.Regions;
using TalteRo.ChangeTracking;
using MibeTra.Views;
using System.IO;
using System.Linq;

namespace MibeTra.ViewModels {
    public partial class ChangeImporterBrowsePageViewModel : BRASATECChangeImporterBrowserBase, INavigationAware, IFileDragDropTarget, IFileDragDropMouseEffect {
        public bool Show { get => show; set => SetProperty(ref show, value); }
        public ChangeImporterBrowsePageViewModel(IMSPHelper mspHelper, IRegionManager regionManager, ISSIChangeImporter changeImporter) : base(mspHelper, regionManager, changeImporter) {
        }
        protected override void AcceptImportableChanges(ImportableChanges changes) {
            NavigationParameters n = new NavigationParameters();
            // The summary page has to read the changes back under this same key.
            n.Add("ImportableChanges", changes);
            _regionManager.Regions["BRASATECChangeImporter"].RequestNavigate("ChangeImporterSummaryPage", n);
        }
        public bool IsNavigationTarget(NavigationContext navigationContext) {
            // Returning true lets Prism reuse this instance when the wizard comes back to the
            // page.
            return true;
        }
        public void OnNavigatedFrom(NavigationContext navigationContext) {
        }
        public void OnNavigatedTo(NavigationContext navigationContext) {
        }
        public void OnFileDrop(string[] filepaths) {
            // On an empty array FirstOrDefault gives null, and File.Exists(null) is false, so
            // nothing happens; any paths after the first are ignored.
            string firstFile = filepaths.FirstOrDefault();
            if (File.Exists(firstFile)) {
                DeserializeTCSFile(firstFile); 
            }
        }
    }
}
