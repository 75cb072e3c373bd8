using System.Windows;
using Prism.Regions;
using CyraVik.WPF.Extended;

namespace MibeTra.Views.FourteenPoint
{
    /// <summary>
    /// Interaction logic for BRASATEC14PointAdditionalSettings.xaml
    /// </summary>
    public partial class BRASATEC14PointAdditionalSettings : SSIUserControl
    {
        /// <summary>
        /// Has no logic beyond XAML setup; the list boxes are released on unload.
        /// </summary>
        public BRASATEC14PointAdditionalSettings()
        {
            InitializeComponent();
        }

        private void BRASATECUserControl_Unloaded(object sender, RoutedEventArgs e)
        {
            // deregister list box events (there was a bug that the listbox would not be garbage collected - the SelectionChanged event was keeping the listbox in memory)
            ListBoxHelper.UnhookListboxEvents(lstAdditionalAudits);
            // Both list boxes must be unhooked; leaving either one would keep it alive after the
            // view is gone.
            ListBoxHelper.UnhookListboxEvents(lstExcelExportFields);
        }
    }

}
