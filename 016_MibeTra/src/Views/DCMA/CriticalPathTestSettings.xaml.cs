/*
 * Builds the settings control from its XAML through InitializeComponent, and adds no further
 * code-behind logic.
 */
using System.Windows;
using Prism.Events;

using CyraVik.WPF.Extended;

namespace MibeTra.Views.DCMA
{
    /// <summary>
    /// Interaction logic for CriticalPathTestSettings.xaml
    /// </summary>
    public partial class CriticalPathTestSettings : SSIUserControl
    {
        public CriticalPathTestSettings()
        {
            InitializeComponent();
        }
    }

}
