/*
 * Builds the vertical toolbox task pane from its XAML and binds it to a ToolboxViewModel resolved
 * from the Prism container.
 */
using Prism.Ioc;
using MibeTra.ViewModels;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Extended;
namespace MibeTra.Views

{
    /// <summary>
    /// Interaction logic for ToolboxVertical.xaml
    /// </summary>
    public partial class ToolboxVertical : SSIUserControl, ITaskPaneView
    {
        public ToolboxVertical()
        {
            InitializeComponent();
            DataContext = ContainerLocator.Container.Resolve<ToolboxViewModel>();
        }
    }
}
