/*
 * Code-behind whose constructor only loads the page's XAML-defined content.
 */
using System.Windows.Controls;
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class ChangeImporterBrowsePage : SSIUserControl
    {
        public ChangeImporterBrowsePage()
        {
            InitializeComponent();
        }
    }
}
