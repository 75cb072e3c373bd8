using Prism.Ioc;
using Prism.Modularity;
using Prism.Regions;
using ElvaZa.IPMDAR.Settings;
using ElvaZa.IPMDAR.ViewModels;
using ElvaZa.IPMDAR.Views;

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

        /// <summary>
        /// Registers the SPD export dialog the ribbon opens by its view name, its pages and the generator behind it; one settings profile is shared by all.
        /// </summary>
        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            RegisterExportServices(containerRegistry);
            containerRegistry.RegisterDialog<IPMDARExportView, IPMDARExportViewModel>();
            containerRegistry.RegisterDialog<IPMDARCrossReferencesView, IPMDARCrossReferencesViewModel>();
            containerRegistry.RegisterForNavigation<TasksView>();
            containerRegistry.RegisterForNavigation<ResourceAssignmentView>();
            containerRegistry.RegisterForNavigation<IPMDARCrossReferenceValuesView>();
        }

        /// <summary>
        /// The settings and the generator the export runs on, apart from the WPF views.
        /// </summary>
        public static void RegisterExportServices(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterSingleton<I_IPMDAR_Settings, IPMDAR_Settings>();
            containerRegistry.Register<I_IPMDAR_CalendarExceptionObjectGenerator, IPMDAR_CalendarExceptionObjectGenerator>();
            containerRegistry.Register<I_IPMDAR_ObjectGenerator, IPMDAR_ObjectGenerator>();
            containerRegistry.Register<ISPDGenerator, SPDGenerator>();
        }
    }
}
