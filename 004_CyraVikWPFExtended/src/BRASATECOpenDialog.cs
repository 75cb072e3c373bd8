using Microsoft.Win32;
using CyraVik.WPF.Core;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Extended;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Interaction logic for BRASATECOpenDialog.xaml
    /// </summary>
    public partial class BRASATECOpenDialog : SSIUserControl
    {
        /// <summary>
        /// Content is defined in the XAML: a single BRASATECListView.
        /// </summary>
        public BRASATECOpenDialog()
        {
            this.InitializeComponent();
        }
    }
}
