using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
    public partial class DependencyTracerConfig : BRASATECUserControl
    {
        public DependencyTracerConfig()
        {
            InitializeComponent();
        }
    }
}
