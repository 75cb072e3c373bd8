/*
 * Holds the settings view shared by the multi-project tools, and its only behaviour is loading its
 * markup.
 */
using System.CodeDom.Compiler;
using System.Windows.Controls;
using System.Windows.Markup;
using CyraVik.WPF.Extended;

namespace MibeTra.Views.MultiProject
{
    /// <summary>
    /// Interaction logic for MultiProjectToolsCommonSettings.xaml
    /// </summary>
    public partial class MultiProjectToolsCommonSettings : SSIUserControl, IComponentConnector
    {
        /// <summary>
        /// InitializeComponent loads the markup and connects its named elements.
        /// </summary>
        public MultiProjectToolsCommonSettings() => this.InitializeComponent();
    }
}
