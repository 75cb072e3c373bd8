using CyraVik.WPF.Extended;
using MibeTra.ViewModels.Casper;
using Prism.Ioc;

namespace MibeTra.Views.Casper
{
    public partial class BRASATECCasperAI : SSIUserControl, ITaskPaneView
    {
        /// <summary>
        /// Casper chat pane; its view model comes from the container.
        /// </summary>
        public BRASATECCasperAI()
        {
            InitializeComponent();
            DataContext = ContainerLocator.Container.Resolve<BRASATECCasperAIViewModel>();
        }
    }
}
