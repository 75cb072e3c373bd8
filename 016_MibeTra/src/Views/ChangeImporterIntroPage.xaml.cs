/*
 * Code-behind for ChangeImporterIntroPage; it only loads its XAML.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class ChangeImporterIntroPage : SSIUserControl
    {
        public ChangeImporterIntroPage()
        {
            InitializeComponent();
        }
    }
}
