/*
 * Hosts a Prism region: the region manager resolved from the shared container is attached to the
 * CCSSIChangeImporter element, which is then registered under the region name
 * BRASATECChangeImporter.
 */
using Prism.Ioc;
using Prism.Regions;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class BRASATECChangeImporter : CyraVik.WPF.Extended.SSIUserControl, ITaskPaneView
    {
        public BRASATECChangeImporter()
        {
            InitializeComponent();

            var regionManager = Prism.Ioc.ContainerLocator.Container
                .Resolve<IRegionManager>();

            RegionManager.SetRegionManager(CCSSIChangeImporter, regionManager);
            RegionManager.SetRegionName(CCSSIChangeImporter, "BRASATECChangeImporter");
        }
    }
}
