/*
 * Code-behind for a settings user control that only builds its XAML-defined content; it sets no
 * data context and wires no events in code.
 */
using Prism.Events;
using Prism.Regions;
using Prism.Ioc;
using MibeTra.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;

namespace MibeTra.Views.BRASATECAddInSettings
{
    /// <summary>
    /// Interaction logic for ElvaZaAddInSettings.xaml
    /// </summary>
    public partial class ElvaZaAddInSettings : SSIUserControl
    {
        public ElvaZaAddInSettings()
        {
            InitializeComponent();
        }
    }
}
