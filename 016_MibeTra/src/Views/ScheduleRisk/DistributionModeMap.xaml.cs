/*
 * Code-behind for the distribution mode map control, which only builds its XAML content and sets
 * no data context in code.
 */
using Prism.Commands;
using System.Windows;
using System.Windows.Controls;
using MibeTra.Views.Subtasks;
using Microsoft.Win32;

using CyraVik.WPF.Extended;

namespace MibeTra.Views.ScheduleRisk
{
    /// <summary>
    /// Interaction logic for DistributionModeMap.xaml
    /// </summary>
    public partial class DistributionModeMap : SSIUserControl
    {
        public DistributionModeMap()
        {
            InitializeComponent();
        }
    }


}
