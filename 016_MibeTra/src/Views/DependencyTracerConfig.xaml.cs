/*
 * Code-behind that only loads the XAML-defined content on construction.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class DependencyTracerConfig : SSIUserControl
    {
        public DependencyTracerConfig()
        {
            InitializeComponent();
        }
    }
}
