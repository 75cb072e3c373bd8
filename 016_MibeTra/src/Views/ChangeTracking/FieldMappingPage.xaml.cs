/*
 * Code-behind for the field mapping page; it only loads its XAML-defined content.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views.ChangeTracking
{
    /// <summary>
    /// Interaction logic for FieldMappingPage.xaml
    /// </summary>
    public partial class FieldMappingPage : SSIUserControl
    {
        public FieldMappingPage()
        {
            InitializeComponent();
        }
    }
}
