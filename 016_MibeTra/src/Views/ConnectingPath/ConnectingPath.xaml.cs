/*
 * Hosts a tab control as a Prism region named "ConnectingPath", registered with the
 * application-wide region manager so that views can be navigated into it by name.
 */
using CyraVik.WPF.Extended;
using Prism.Events;
using System.Windows;
using Prism.Ioc;
using Prism.Regions;

namespace MibeTra.Views.ConnectingPath
{
    /// <summary>
    /// Interaction logic for ConnectingPath.xaml
    /// </summary>
    public partial class ConnectingPath : SSIUserControl
    {
        public ConnectingPath()
        {
            InitializeComponent();
            // This runs after InitializeComponent because that call creates
            // directionalPathTabControl from the XAML.
            IRegionManager DIregionManager = ContainerLocator.Container.Resolve<IRegionManager>();
            RegionManager.SetRegionManager(directionalPathTabControl, DIregionManager);
            RegionManager.SetRegionName(directionalPathTabControl, "ConnectingPath");
        }
    }

}
