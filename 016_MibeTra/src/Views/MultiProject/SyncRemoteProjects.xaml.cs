using System.Windows;
using Prism.Events;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
// required to use the IContainerProviderExtensions.Resolve<IRegionManager>() extension method
using Prism.Ioc;
// requried to use the RegionManager class
using Prism.Regions;

namespace MibeTra.Views.MultiProject
{
    /// <summary>
    /// Interaction logic for SyncRemoteProjects.xaml
    /// </summary>
    public partial class SyncRemoteProjects : SSIUserControl
    {
        // remove dependency on Unity
        // https://stackoverflow.com/questions/46940872/best-practices-to-avoid-unity-container-in-the-app-for-prism
        // https://stackoverflow.com/questions/43467579/how-to-get-ievents-from-regions-in-prism
        // It is often assumed that you need to use dependency injection to inject the IEventAggregator instance i your classes, 
        // but you're free to retrieve it directly if you need it
        public SyncRemoteProjects()
        {
            // InitializeComponent must run first, since it creates the tab control that the region
            // calls below attach to.
            InitializeComponent();

            // The region manager is fetched from the container locator rather than injected, so
            // this view can still be created by XAML with a parameterless constructor.
            IRegionManager DIregionManager = ContainerLocator.Container.Resolve<IRegionManager>();
            RegionManager.SetRegionManager(SyncRemoteProjectsTabControl, DIregionManager);
            // Views registered for the "SyncRemoteProjects" region appear as tabs here; the name
            // must match the registration exactly.
            RegionManager.SetRegionName(SyncRemoteProjectsTabControl, "SyncRemoteProjects");
        }
    }
}
