/*
 * Code-behind for SingleFieldSelector; it only loads the control's XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views.Universal
{
    public partial class SingleFieldSelector : SSIUserControl
    {
        public SingleFieldSelector()
        {
            InitializeComponent();
        }
    }
}
