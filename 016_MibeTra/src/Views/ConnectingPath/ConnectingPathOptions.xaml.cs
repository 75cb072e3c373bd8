/*
 * Code-behind for the connecting path options view; it only loads its XAML-defined content.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views.ConnectingPath
{
    /// <summary>
    /// Interaction logic for ConnectingPathOptions.xaml
    /// </summary>
    public partial class ConnectingPathOptions : SSIUserControl
    {
        public ConnectingPathOptions()
        {
            InitializeComponent();
        }
    }
}
