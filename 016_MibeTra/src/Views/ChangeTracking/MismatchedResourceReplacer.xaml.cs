/*
 * Code-behind for MismatchedResourceReplacer; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.ChangeTracking
{
    public partial class MismatchedResourceReplacer : SSIUserControl
    {
        public MismatchedResourceReplacer()
        {
            InitializeComponent();
        }
    }
}
