/*
 * Code-behind for the change importer options view; it only loads its XAML-defined content.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views.ChangeTracking
{
    /// <summary>
    /// Interaction logic for ChangeImporterOptions.xaml
    /// </summary>
    public partial class ChangeImporterOptions : SSIUserControl
    {
        public ChangeImporterOptions()
        {
            InitializeComponent();
        }
    }
}
