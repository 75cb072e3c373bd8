/*
 * Builds the vertical watchlist task pane with the same steps as the horizontal one: load the
 * XAML, resolve the watchlist view model from the Prism container, select this view's first tab
 * and bind.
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
    /// Interaction logic for BRASATECWatchlistVertical.xaml
    /// </summary>
    public partial class BRASATECWatchlistVertical : SSIUserControl, ITaskPaneView
    {
        public BRASATECWatchlistVertical() : base()
        {
            InitializeComponent();
            BRASATECWatchlistViewModel _vm = ContainerLocator.Container.Resolve<BRASATECWatchlistViewModel>();
            // tabWatch1 exists only after InitializeComponent has run.
            _vm.SelectedTab = tabWatch1;
            DataContext = _vm;
        }
    }
}
