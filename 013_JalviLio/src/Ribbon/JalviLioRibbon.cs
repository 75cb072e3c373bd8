/*
 * Handles the Excel ribbon's load and click events. Six of the nine click handlers pass a macro
 * call to LaunchFeature, which runs it only when the bootstrapper approves use for the current
 * Excel window handle. The license button opens the key form and then re-checks the stored key to
 * set its own visibility. The updates button either opens an updater dialog or shows a warning
 * with the returned reason.
 */
using System;
using System.Windows.Forms;
using Microsoft.Office.Tools.Ribbon;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Views;
using CyraVik.Common.TextServices;
using CyraVik.MSExcel.Utilities.Extensions;
using Process = System.Diagnostics.Process;

namespace JalviLio.Ribbon
{
    public partial class JalviLioRibbon
    {
        /// <summary>
        /// Runs when the ribbon loads, so the license button's visibility matches the stored key
        /// from the start.
        /// </summary>
        private void Ribbon_Load(object sender, RibbonUIEventArgs e)
        {
            CheckForLicenseKey();
        }

        /// <summary>
        /// Shows the license button only when the key is null, empty or whitespace, and returns
        /// true exactly in that case.
        /// </summary>
        public bool CheckForLicenseKey()
        {
            if (string.IsNullOrWhiteSpace(Globals.ThisAddIn.BRASATECApp.UserInfo.LicenseKey))
                btnEnterLicenseKey.Visible = true;
            else btnEnterLicenseKey.Visible = false;

            return btnEnterLicenseKey.Visible;
        }

        /// <summary>
        /// If the bootstrapper check fails, the action is silently skipped. A null action is
        /// tolerated by the null-conditional invoke.
        /// </summary>
        public  void LaunchFeature(Action del)
        {
            if(Globals.ThisAddIn.Boostrapper.IsAldeTixOkayToUse(Globals.ThisAddIn.Application.CurrentExcelWindow().Handle))
            {
                del?.Invoke();
            }
        }
        private void btnOpenFindFilterSettings_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.OpenLookupSettings());
        }

        private void btnOpenStatusWorkbook_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.OpenStatusWorkbookTool());
        }

        private void btnEnterLicenseKey_Click(object sender, RibbonControlEventArgs e)
        {
            Globals.ThisAddIn.Boostrapper.ShowEnterLicenseKeyForm(Globals.ThisAddIn.Application.CurrentExcelWindow().Handle, true);

            // Re-checking after the form call hides the button if a non-blank key is now stored.
            CheckForLicenseKey();
        }

        private void btnOpenCheckForUpdatesForm_Click(object sender, RibbonControlEventArgs e)
        {
            // Item1 says whether checking is allowed, and Item2 holds the message shown when it is
            // not.
            var resultTuple = Globals.ThisAddIn.BRASATECApp.CanUserCheckForUpdates();

            if (resultTuple.Item1)
            {
                var parameters = new DialogParameters(); ;

                parameters.Add("OwnerHandle", Globals.ThisAddIn.Application.CurrentExcelWindow().Handle);

                ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.CurrentExcelWindow().Handle, "AldeTixUpdaterForm", parameters, null, true);
            }
            else
                MessageBox.Show(Globals.ThisAddIn.Application.CurrentExcelWindow(), resultTuple.Item2,
                    Globals.ThisAddIn.BRASATECApp.Name.DescriptionAttr(), MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        private void btnFindInProject_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.FindSelectionInProject());
        }

        private void btnFilterProject_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.FilterProjectForSelection());
        }

        private void btnGetProjectData_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.GetDataFromProject());
        }

        private void btnOpenPerformanceReportTools_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.OpenPerformanceReportsTool());
        }

        private void btnHelp_Click(object sender, RibbonControlEventArgs e)
        {
            // This handler skips LaunchFeature, so help opens without the bootstrapper check.
            Process.Start($"http://help.example/helpandsuport/ssiait/index.htm");
        }

        private void btnOpenResourceLoadingTool_Click(object sender, RibbonControlEventArgs e)
        {
            LaunchFeature(() => Globals.ThisAddIn.VBAMacros.OpenResourceLoadingWorkbookTool());
        }
    }
}
