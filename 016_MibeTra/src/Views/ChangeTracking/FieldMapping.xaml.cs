/*
 * Code-behind for FieldMapping; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.ChangeTracking
{
    public partial class FieldMapping : SSIUserControl
    {
        public FieldMapping()
        {
            InitializeComponent();
        }
    }
}
