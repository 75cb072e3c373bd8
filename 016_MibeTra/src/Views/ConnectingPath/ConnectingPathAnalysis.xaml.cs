/*
 * Only builds the control from its XAML through InitializeComponent; this code-behind adds no
 * further behaviour of its own.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using Prism.Events;
using CyraVik.Common.ProgressIndication;

namespace MibeTra.Views.ConnectingPath
{
    /// <summary>
    /// Interaction logic for ConnectingPathAnalysis.xaml
    /// </summary>
    public partial class ConnectingPathAnalysis : SSIUserControl
    {
        public ConnectingPathAnalysis()
        {
            InitializeComponent();
        }
    }
}
