/*
 * Code-behind for BRASATECDatePicker; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class BRASATECDatePicker : SSIUserControl
    {
        public BRASATECDatePicker()
        {
            InitializeComponent();
        }
    }
}
