/*
 * Builds the trace tools view and registers its tab control as the Prism region named
 * "TraceTools", so views added to that region through the region manager appear as tabs.
 */
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using CyraVik.Common.Extensions;

using CyraVik.WPF.Extended;

using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;


namespace MibeTra.Views
{
    /// <summary>
    /// Interaction logic for TraceTools.xaml
    /// </summary>
    public partial class TraceTools : SSIUserControl
    {
        public TraceTools()
            :base()
        {
            InitializeComponent();
            IRegionManager _regionManager = ContainerLocator.Container.Resolve<IRegionManager>();
            // The manager is set explicitly on the tab control, which exists only once
            // InitializeComponent has created it.
            RegionManager.SetRegionManager(this.TraceToolsTabControl, _regionManager);
            RegionManager.SetRegionName(this.TraceToolsTabControl, "TraceTools");
        }
    }
}
