using Microsoft.Office.Tools.Ribbon;

namespace JalviLio.Ribbon
{
    partial class JalviLioRibbon : Microsoft.Office.Tools.Ribbon.RibbonBase
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public JalviLioRibbon()
            : base(Globals.Factory.GetRibbonFactory())
        {
            InitializeComponent();
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>

        private void InitializeComponent()
        {
            this.JalviLioTab = this.Factory.CreateRibbonTab();
            this.grpStatusWorkbook = this.Factory.CreateRibbonGroup();
            this.btnOpenStatusWorkbook = this.Factory.CreateRibbonButton();
            this.btnOpenResourceLoadingTool = this.Factory.CreateRibbonButton();
            this.grpFind = this.Factory.CreateRibbonGroup();
            this.btnFindInProject = this.Factory.CreateRibbonButton();
            this.btnFilterProject = this.Factory.CreateRibbonButton();
            this.btnOpenFindFilterSettings = this.Factory.CreateRibbonButton();
            this.btnGetProjectData = this.Factory.CreateRibbonButton();
            this.grpPerformanceVsBL = this.Factory.CreateRibbonGroup();
            this.btnOpenPerformanceReportTools = this.Factory.CreateRibbonButton();
            this.grpHelpAndSupport = this.Factory.CreateRibbonGroup();
            this.btnHelp = this.Factory.CreateRibbonButton();
            this.btnOpenCheckForUpdatesForm = this.Factory.CreateRibbonButton();
            this.btnEnterLicenseKey = this.Factory.CreateRibbonButton();
            this.JalviLioTab.SuspendLayout();
            this.grpStatusWorkbook.SuspendLayout();
            this.grpFind.SuspendLayout();
            this.grpPerformanceVsBL.SuspendLayout();
            this.grpHelpAndSupport.SuspendLayout();
            this.SuspendLayout();
            // 
            // JalviLioTab
            // 
            this.JalviLioTab.Groups.Add(this.grpStatusWorkbook);
            this.JalviLioTab.Groups.Add(this.grpFind);
            this.JalviLioTab.Groups.Add(this.grpPerformanceVsBL);
            this.JalviLioTab.Groups.Add(this.grpHelpAndSupport);
            this.JalviLioTab.Label = "BRASATEC Tools for Excel";
            this.JalviLioTab.Name = "JalviLioTab";
            // 
            // grpStatusWorkbook
            // 
            this.grpStatusWorkbook.Items.Add(this.btnOpenStatusWorkbook);
            this.grpStatusWorkbook.Items.Add(this.btnOpenResourceLoadingTool);
            this.grpStatusWorkbook.Label = "Workbook Tools";
            this.grpStatusWorkbook.Name = "grpStatusWorkbook";
            // 
            // btnOpenStatusWorkbook
            // 
            this.btnOpenStatusWorkbook.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnOpenStatusWorkbook.Label = "Status Turnaround Workbook Tools";
            this.btnOpenStatusWorkbook.Name = "btnOpenStatusWorkbook";
            this.btnOpenStatusWorkbook.OfficeImageId = "ListSynchronize";
            this.btnOpenStatusWorkbook.ShowImage = true;
            this.btnOpenStatusWorkbook.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenStatusWorkbook_Click);
            // 
            // btnOpenResourceLoadingTool
            // 
            this.btnOpenResourceLoadingTool.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnOpenResourceLoadingTool.Label = "Resource Loading Workbook Tool";
            this.btnOpenResourceLoadingTool.Name = "btnOpenResourceLoadingTool";
            this.btnOpenResourceLoadingTool.OfficeImageId = "NewTaskRequest2";
            this.btnOpenResourceLoadingTool.ShowImage = true;
            this.btnOpenResourceLoadingTool.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenResourceLoadingTool_Click);
            // 
            // grpFind
            // 
            this.grpFind.Items.Add(this.btnFindInProject);
            this.grpFind.Items.Add(this.btnFilterProject);
            this.grpFind.Items.Add(this.btnOpenFindFilterSettings);
            this.grpFind.Items.Add(this.btnGetProjectData);
            this.grpFind.Label = "Find/Filter MS Project";
            this.grpFind.Name = "grpFind";
            // 
            // btnFindInProject
            // 
            this.btnFindInProject.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnFindInProject.Label = "Find In Project";
            this.btnFindInProject.Name = "btnFindInProject";
            this.btnFindInProject.OfficeImageId = "ZoomToSelection";
            this.btnFindInProject.ShowImage = true;
            this.btnFindInProject.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnFindInProject_Click);
            // 
            // btnFilterProject
            // 
            this.btnFilterProject.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnFilterProject.Label = "Filter Project";
            this.btnFilterProject.Name = "btnFilterProject";
            this.btnFilterProject.OfficeImageId = "ApplyFilter";
            this.btnFilterProject.ShowImage = true;
            this.btnFilterProject.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnFilterProject_Click);
            // 
            // btnOpenFindFilterSettings
            // 
            this.btnOpenFindFilterSettings.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnOpenFindFilterSettings.Label = "Find/Filter Settings";
            this.btnOpenFindFilterSettings.Name = "btnOpenFindFilterSettings";
            this.btnOpenFindFilterSettings.OfficeImageId = "SmartArtChangeColorsGallery";
            this.btnOpenFindFilterSettings.ShowImage = true;
            this.btnOpenFindFilterSettings.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenFindFilterSettings_Click);
            // 
            // btnGetProjectData
            // 
            this.btnGetProjectData.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnGetProjectData.Label = "Lookup Data from Project";
            this.btnGetProjectData.Name = "btnGetProjectData";
            this.btnGetProjectData.OfficeImageId = "MicrosoftProject";
            this.btnGetProjectData.ShowImage = true;
            this.btnGetProjectData.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnGetProjectData_Click);
            // 
            // grpPerformanceVsBL
            // 
            this.grpPerformanceVsBL.Items.Add(this.btnOpenPerformanceReportTools);
            this.grpPerformanceVsBL.Label = "Performance Reporting";
            this.grpPerformanceVsBL.Name = "grpPerformanceVsBL";
            // 
            // btnOpenPerformanceReportTools
            // 
            this.btnOpenPerformanceReportTools.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnOpenPerformanceReportTools.Label = "Performance Reports";
            this.btnOpenPerformanceReportTools.Name = "btnOpenPerformanceReportTools";
            this.btnOpenPerformanceReportTools.OfficeImageId = "Chart3DColumnChart";
            this.btnOpenPerformanceReportTools.ShowImage = true;
            this.btnOpenPerformanceReportTools.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenPerformanceReportTools_Click);
            // 
            // grpHelpAndSupport
            // 
            this.grpHelpAndSupport.Items.Add(this.btnHelp);
            this.grpHelpAndSupport.Items.Add(this.btnOpenCheckForUpdatesForm);
            this.grpHelpAndSupport.Items.Add(this.btnEnterLicenseKey);
            this.grpHelpAndSupport.Label = "Help and Support";
            this.grpHelpAndSupport.Name = "grpHelpAndSupport";
            // 
            // btnHelp
            // 
            this.btnHelp.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnHelp.Label = "Help";
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.OfficeImageId = "FunctionsLogicalInsertGallery";
            this.btnHelp.ShowImage = true;
            this.btnHelp.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnHelp_Click);
            // 
            // btnOpenCheckForUpdatesForm
            // 
            this.btnOpenCheckForUpdatesForm.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnOpenCheckForUpdatesForm.Label = "Check For Updates";
            this.btnOpenCheckForUpdatesForm.Name = "btnOpenCheckForUpdatesForm";
            this.btnOpenCheckForUpdatesForm.OfficeImageId = "FunctionsLookupReferenceInsertGallery";
            this.btnOpenCheckForUpdatesForm.ShowImage = true;
            this.btnOpenCheckForUpdatesForm.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnOpenCheckForUpdatesForm_Click);
            // 
            // btnEnterLicenseKey
            // 
            this.btnEnterLicenseKey.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge;
            this.btnEnterLicenseKey.Label = "Enter License Key";
            this.btnEnterLicenseKey.Name = "btnEnterLicenseKey";
            this.btnEnterLicenseKey.OfficeImageId = "AdpPrimaryKey";
            this.btnEnterLicenseKey.ShowImage = true;
            this.btnEnterLicenseKey.Click += new Microsoft.Office.Tools.Ribbon.RibbonControlEventHandler(this.btnEnterLicenseKey_Click);
            // 
            // JalviLioRibbon
            // 
            this.Name = "JalviLioRibbon";
            this.RibbonType = "Microsoft.Excel.Workbook";
            this.Tabs.Add(this.JalviLioTab);
            this.Load += new Microsoft.Office.Tools.Ribbon.RibbonUIEventHandler(this.Ribbon_Load);
            this.JalviLioTab.ResumeLayout(false);
            this.JalviLioTab.PerformLayout();
            this.grpStatusWorkbook.ResumeLayout(false);
            this.grpStatusWorkbook.PerformLayout();
            this.grpFind.ResumeLayout(false);
            this.grpFind.PerformLayout();
            this.grpPerformanceVsBL.ResumeLayout(false);
            this.grpPerformanceVsBL.PerformLayout();
            this.grpHelpAndSupport.ResumeLayout(false);
            this.grpHelpAndSupport.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal Microsoft.Office.Tools.Ribbon.RibbonTab JalviLioTab;
        internal RibbonGroup grpStatusWorkbook;
        internal RibbonGroup grpFind;
        internal RibbonGroup grpPerformanceVsBL;
        internal RibbonGroup grpHelpAndSupport;
        internal RibbonButton btnOpenStatusWorkbook;
        internal RibbonButton btnOpenResourceLoadingTool;
        internal RibbonButton btnFindInProject;
        internal RibbonButton btnFilterProject;
        internal RibbonButton btnOpenFindFilterSettings;
        internal RibbonButton btnGetProjectData;
        internal RibbonButton btnOpenPerformanceReportTools;
        internal RibbonButton btnHelp;
        internal RibbonButton btnOpenCheckForUpdatesForm;
        internal RibbonButton btnEnterLicenseKey;
    }

    partial class ThisRibbonCollection
    {
        internal JalviLioRibbon Ribbon
        {
            get { return this.GetRibbon<JalviLioRibbon>(); }
        }
    }
}
