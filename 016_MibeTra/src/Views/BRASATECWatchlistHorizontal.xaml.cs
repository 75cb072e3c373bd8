/*
 * Builds the horizontal watchlist task pane and binds it to a container-resolved watchlist view
 * model whose selected tab is set to this view's first tab.
 */
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using MibeTra.ViewModels;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using MibeTra.Views.Subtasks;
using MSProjectUtilities;
using CyraVik.WPF.Extended;


namespace MibeTra.Views
{
    /// <summary>
    /// Interaction logic for BRASATECWatchlistHorizontal.xaml
    /// </summary>
    public partial class BRASATECWatchlistHorizontal : SSIUserControl, ITaskPaneView
    {
        public BRASATECWatchlistHorizontal() : base()
        {
            InitializeComponent();
            BRASATECWatchlistViewModel _vm = ContainerLocator.Container.Resolve<BRASATECWatchlistViewModel>();
            // This must follow InitializeComponent, which is what assigns the named tabWatch1
            // field; before that call the field is null.
            _vm.SelectedTab = tabWatch1;
            DataContext = _vm;
        }
    }
}
