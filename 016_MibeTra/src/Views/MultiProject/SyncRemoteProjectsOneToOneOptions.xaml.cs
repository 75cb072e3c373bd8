/*
 * Code-behind for SyncRemoteProjectsOneToOneOptions; the constructor only loads its XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.MultiProject
{
    public partial class SyncRemoteProjectsOneToOneOptions : SSIUserControl
    {
        public SyncRemoteProjectsOneToOneOptions()
        {
            InitializeComponent();
        }
    }
}
