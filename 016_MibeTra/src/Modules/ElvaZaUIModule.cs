/*
 * Prism module that, once loaded, maps named UI regions to the views they display. OnInitialized
 * uses the region manager received in the constructor to register view types against five region
 * names, and Prism creates each view when its region is created. Several regions get more than one
 * view, and those views are added in the order they are registered here, so the order of these
 * calls decides their order in the region. Region names are plain strings and must match the names
 * given to the regions where they are declared.
 */
using System.Windows.Controls;

using Prism.Ioc;
using Prism.Modularity;
using Prism.Regions;

namespace MibeTra.Modules
{
    public partial class ElvaZaUIModule : IModule
    {
        private readonly IRegionManager RegionManager;

        /// <summary>
        /// The region manager is kept for OnInitialized, which registers with it the pages each
        /// region shows when it appears.
        /// </summary>
        public ElvaZaUIModule(IRegionManager regionManager)
        {
            this.RegionManager = regionManager;
        }

        public void OnInitialized(IContainerProvider containerProvider)
        {
            // No UI logic should execute here.
            // This method may be empty
            this.RegionManager.RegisterViewWithRegion("DirectionalPath", typeof(Views.DirectionalPath.DirectionalPathOptions));
            // DirectionalPath gets its options view first and then its analysis view.
            // ConnectingPath and SyncRemoteProjects follow the same pattern.
            this.RegionManager.RegisterViewWithRegion("DirectionalPath", typeof(Views.DirectionalPath.DirectionalPathAnalysis));
            this.RegionManager.RegisterViewWithRegion("ConnectingPath", typeof(Views.ConnectingPath.ConnectingPathOptions));
            this.RegionManager.RegisterViewWithRegion("ConnectingPath", typeof(Views.ConnectingPath.ConnectingPathAnalysis));
            this.RegionManager.RegisterViewWithRegion("TraceTools", typeof(Views.DrivingPathAnalysis));
            this.RegionManager.RegisterViewWithRegion("TraceTools", typeof(Views.MultiPath));
            this.RegionManager.RegisterViewWithRegion("SyncRemoteProjects", typeof(Views.MultiProject.SyncRemoteProjectsSubprojectList));
            this.RegionManager.RegisterViewWithRegion("SyncRemoteProjects", typeof(Views.MultiProject.SyncRemoteProjectsHandoffOptions));
            this.RegionManager.RegisterViewWithRegion("SyncRemoteProjects", typeof(Views.MultiProject.SyncRemoteProjectsHammockOptions));
            this.RegionManager.RegisterViewWithRegion("SyncRemoteProjects", typeof(Views.MultiProject.SyncRemoteProjectsOneToOneOptions));
            this.RegionManager.RegisterViewWithRegion("BRASATECChangeImporter", typeof(Views.ChangeImporterIntroPage));
        }
    }
}
