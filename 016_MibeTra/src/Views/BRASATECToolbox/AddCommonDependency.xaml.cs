/*
 * Code-behind for AddCommonDependency; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.BRASATECToolbox
{
    public partial class AddCommonDependency : SSIUserControl
    {
        public AddCommonDependency()
        {
            InitializeComponent();
        }
    }
}
