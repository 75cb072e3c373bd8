/*
 * Code-behind for the change recorder options view; it only loads its XAML-defined content.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views.ChangeTracking
{
    /// <summary>
    /// Interaction logic for ChangeRecorderOptions.xaml
    /// </summary>
    public partial class ChangeRecorderOptions : SSIUserControl
    {
        public ChangeRecorderOptions()
        {
            InitializeComponent();
        }
    }
}
