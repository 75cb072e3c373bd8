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
        /// The region manager is only stored; OnInitialized registers nothing, so this module adds
        /// no views by itself.
        /// </summary>
        public ElvaZaUIModule(IRegionManager regionManager)
        {
            this.RegionManager = regionManager;
        }

        public void OnInitialized(IContainerProvider containerProvider)
        {
            // No UI logic should execute here.
            // This method may be empty


        }
    }
}
