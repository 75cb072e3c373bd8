/*
 * Only builds the handoff options control from its XAML. Unlike sibling views, it registers no
 * region and subscribes to no progress events.
 */
using System.Windows;
using Prism.Events;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;

namespace MibeTra.Views.MultiProject
{
    /// <summary>
    /// Interaction logic for SyncRemoteProjectsHandoffOptions.xaml
    /// </summary>
    public partial class SyncRemoteProjectsHandoffOptions : SSIUserControl
    {
        public SyncRemoteProjectsHandoffOptions()
        {
            InitializeComponent();
        }
    }
}
