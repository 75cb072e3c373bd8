using CyraVik.WPF.Extended;
using System.Windows;
using Prism.Events;
// required to use the IContainerProviderExtensions.Resolve<IRegionManager>() extension method
using Prism.Ioc;
// requried to use the RegionManager class
using Prism.Regions;

namespace MibeTra.Views.DirectionalPath
{
    /// <summary>
    /// Interaction logic for DirectionalPath.xaml
    /// </summary>
    public partial class DirectionalPath : SSIUserControl
    {
        // remove dependency on Unity
        // https://stackoverflow.com/questions/46940872/best-practices-to-avoid-unity-container-in-the-app-for-prism
        // https://stackoverflow.com/questions/43467579/how-to-get-ievents-from-regions-in-prism
        // It is often assumed that you need to use dependency injection to inject the IEventAggregator instance i your classes, 
        // but you're free to retrieve it directly if you need it

        public DirectionalPath()
        {
            // Creates directionalPathTabControl before it is registered as a region below.
            InitializeComponent();
            // The region manager comes from the container locator, so this control keeps a
            // parameterless constructor.
            IRegionManager DIregionManager = ContainerLocator.Container.Resolve<IRegionManager>();
            RegionManager.SetRegionManager(directionalPathTabControl, DIregionManager);
            // Views registered to the "DirectionalPath" region become tabs in this control; the
            // name must match.
            RegionManager.SetRegionName(directionalPathTabControl, "DirectionalPath");
        }
    }

}
