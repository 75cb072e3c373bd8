/*
 * Code-behind for SetupEnterpriseDepartments; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class SetupEnterpriseDepartments : SSIUserControl
    {
        public SetupEnterpriseDepartments()
        {
            InitializeComponent();
        }
    }
}
