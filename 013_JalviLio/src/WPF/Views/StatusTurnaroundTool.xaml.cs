/*
 * Code-behind for the status tool view, an SSIUserControl whose content comes entirely from its
 * XAML.
 */
using CyraVik.WPF.Extended;
using System.Windows.Controls;

namespace JalviLio.WPF.Views
{
    /// <summary>
    /// Interaction logic for StatusTurnaroundTool.xaml
    /// </summary>
    public partial class StatusTurnaroundTool : SSIUserControl
    {
        public StatusTurnaroundTool()
        {
            InitializeComponent();
        }
    }
}
