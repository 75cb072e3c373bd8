using Prism.Ioc;
using Prism.Modularity;
using Prism.Regions;

// ReSharper disable once CheckNamespace
namespace ElvaZa.IPMDAR.Modules
{
    /// <inheritdoc />
    /// <summary>
    /// IPMDAR Module
    /// </summary>
    /// <seealso cref="T:Prism.Modularity.IModule" />
    public partial class BRASATEC_IPMDAR_Module : IModule
    {
        /// <summary>
        /// The region manager
        /// </summary>
        private readonly IRegionManager regionManager;

        /// <summary>
        /// Initializes a new instance of the <see cref="BRASATEC_IPMDAR_Module"/> class.
        /// </summary>
        /// <param name="regionManager">The region manager.</param>
        public BRASATEC_IPMDAR_Module(IRegionManager regionManager)
        {
            // The region manager is kept for view registration, but OnInitialized does nothing
            // with it.
            this.regionManager = regionManager;
        }

        /// <summary>
        /// Notifies the module that the container has been created and types have been registered within it.
        /// </summary>
        /// <param name="containerProvider">The container provider.</param>
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }
    }
}
