/*
 * Code-behind for the single-change page; construction only loads its XAML-defined content.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
    public partial class ChangeImporterSingleChangePage : SSIUserControl
    {
        public ChangeImporterSingleChangePage()
        {
            InitializeComponent();
        }
    }
}
