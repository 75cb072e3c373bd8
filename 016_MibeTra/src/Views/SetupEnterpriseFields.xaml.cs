/*
 * Code-behind for SetupEnterpriseFields; it only loads its XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class SetupEnterpriseFields : SSIUserControl
    {
        public SetupEnterpriseFields()
        {
            InitializeComponent();
        }
    }
}
