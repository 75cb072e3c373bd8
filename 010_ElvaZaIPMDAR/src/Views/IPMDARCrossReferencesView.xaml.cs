/*
 * Code-behind for the cross references view that does nothing beyond InitializeComponent, which
 * loads the content defined in its XAML markup.
 */
using System.Windows.Controls;
using ElvaZa.IPMDAR.Models;
using System.Windows;
using Prism.Ioc;
using Prism.Events;
using CyraVik.Common.TextServices;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.Events;
using ElvaZa.IPMDAR.Enums;
using Prism.Commands;
using System.Windows.Controls.Primitives;

namespace ElvaZa.IPMDAR.Views
{
    /// <summary>
    /// Interaction logic for IPMDARCrossReferencesView.xaml
    /// </summary>
    public partial class IPMDARCrossReferencesView : CyraVik.WPF.Extended.SSIUserControl
    {
        public IPMDARCrossReferencesView()
        {
            InitializeComponent();
        }
    }
}
