/*
 * Form shell for the lookup settings: on Load it places a new WPF settings view into the
 * ElementHost, which fills the form.
 */
using JalviLio.WPF.Views;
using System;
using System.Windows.Forms;

namespace JalviLio.WinForms
{
    public partial class WinFormFindFilterSetup : Form
    {
        public WinFormFindFilterSetup()
        {
            InitializeComponent();
        }

        private void WinFormFindFilterSetup_Load(object sender, EventArgs e)
        {
            this.ehWPF.Child = new FindFilterSetupWPF();
        }
    }
}
