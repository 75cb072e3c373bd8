/*
 * Code-behind for a watchlist tab control that only builds its XAML content; it resolves no view
 * model, so any data context comes from its XAML or is inherited.
 */
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using MibeTra.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using MibeTra.Views.Subtasks;
using MSProjectUtilities;
using CyraVik.WPF.Extended;


namespace MibeTra.Views
{
    /// <summary>
    /// Interaction logic for BRASATECWatchlistTab.xaml
    /// </summary>
    public partial class BRASATECWatchlistTab : SSIUserControl
    {
        public BRASATECWatchlistTab() : base()
        {
            InitializeComponent();
        }
    }
}
