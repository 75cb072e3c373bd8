/*
 * Code-behind whose constructor only builds the page's XAML-defined controls.
 */
using CyraVik.WPF.Extended;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class ChangeImporterTaskChangesPage : SSIUserControl
    {
        public ChangeImporterTaskChangesPage()
        {
            InitializeComponent();
        }
    }
}
