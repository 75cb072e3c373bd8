/*
 * Code-behind for IgnorableFieldSelection; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.ChangeTracking
{
    public partial class IgnorableFieldSelection : SSIUserControl
    {
        public IgnorableFieldSelection()
        {
            InitializeComponent();
        }
    }
}
