/*
 * Code-behind for BRASATECWatchlistSettings; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class BRASATECWatchlistSettings : SSIUserControl
    {
        public BRASATECWatchlistSettings()
        {
            InitializeComponent();
        }
    }
}
