/*
 * Builds the lookup settings view from its XAML and gives each new instance its own new view model
 * as data context.
 */
using JalviLio.WPF.ViewModels;
using System.Windows.Controls;

namespace JalviLio.WPF.Views
{
    /// <summary>
    /// Interaction logic for FindFilterSetupWPF.xaml
    /// </summary>
    public partial class FindFilterSetupWPF : UserControl
    {
        public FindFilterSetupWPF()
        {
            InitializeComponent();
            this.DataContext = new FindFilterSetupWPFViewModel();
        }
    }
}
