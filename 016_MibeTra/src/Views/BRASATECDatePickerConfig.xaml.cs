/*
 * Code-behind for BRASATECDatePickerConfig; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class BRASATECDatePickerConfig : SSIUserControl
    {
        public BRASATECDatePickerConfig()
        {
            InitializeComponent();
        }
    }
}
