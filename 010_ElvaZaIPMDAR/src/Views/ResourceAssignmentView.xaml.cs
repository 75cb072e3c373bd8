/*
 * Code-behind for the resource assignment view; it only loads its XAML content through
 * InitializeComponent.
 */
using System.Windows.Controls;

namespace ElvaZa.IPMDAR.Views
{
    /// <summary>
    /// Interaction logic for ResourceAssignmentView.xaml
    /// </summary>
    public partial class ResourceAssignmentView : CyraVik.WPF.Extended.SSIUserControl
    {
        public ResourceAssignmentView()
        {
            InitializeComponent();
        }
    }
}
