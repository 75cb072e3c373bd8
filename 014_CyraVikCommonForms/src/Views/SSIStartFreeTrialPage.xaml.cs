/*
 * Code-behind for a user control whose constructor only loads its XAML-defined content through
 * InitializeComponent.
 */
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.Common.Forms.Views
{

    public partial class SSIStartFreeTrialPage : UserControl
    {
        public SSIStartFreeTrialPage()
        {
            this.InitializeComponent();
    
        }
    

        private void DockPanel_QueryContinueDrag(object sender, QueryContinueDragEventArgs e)
        {
            
        }
    }


}
