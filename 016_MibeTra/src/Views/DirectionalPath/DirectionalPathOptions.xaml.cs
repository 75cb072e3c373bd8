/*
 * Code-behind for DirectionalPathOptions; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.DirectionalPath
{
    public partial class DirectionalPathOptions : SSIUserControl
    {
        public DirectionalPathOptions()
        {
            InitializeComponent();
        }
    }
}
