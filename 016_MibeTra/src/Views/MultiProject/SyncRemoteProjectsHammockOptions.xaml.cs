/*
 * Code-behind for SyncRemoteProjectsHammockOptions; the constructor only loads its XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.MultiProject
{
    public partial class SyncRemoteProjectsHammockOptions : SSIUserControl
    {
        public SyncRemoteProjectsHammockOptions()
        {
            InitializeComponent();
        }
    }
}
