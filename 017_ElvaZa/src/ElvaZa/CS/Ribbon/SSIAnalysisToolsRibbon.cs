/*
 * Hosts the add-in's custom Microsoft Project ribbon. It supplies the ribbon XML from an embedded
 * resource, answers the ribbon's label, image and visibility callbacks, and routes button clicks,
 * by control id, to tools shown as dialogs, task panes, WinForms forms or VBA-backed forms.
 * OnSSIRibbonButtonClicked is the hub: it handles a few help and settings buttons first, then
 * applies the license check, lazily resolves the shared project helper and event subscriptions,
 * refreshes stale subproject info, and dispatches through a switch. The shared VSTOToolsOpen set
 * keeps each dialog tool to one open window until its close callback runs. Long operations are
 * bracketed by optimizer start/end calls and, for edits, undo transactions. The change recorder's
 * state drives the cut/copy/paste intercepts and the record button's look.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Fields;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.MSProject;
using Microsoft.WindowsAPICodePack.Dialogs;
using OfficeOpenXml;
using Prism.Common;
using Prism.Events;
using Prism.Ioc;
using Prism.Services.Dialogs;
using TalteRo;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Events;
using TalteRo.ChangeTracking.Recording;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.DependencyAnalysis.DirectionalPath;
using TalteRo.Statusing;
using TalteRo.Toolbox;
using ElvaZa.CS.Utilities;
using MibeTra.Models;
using MibeTra.ViewModels;
using MibeTra.ViewModels.ScheduleRisk;
using MibeTra.Views;
using MibeTra.WinFormHosts;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Events;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.TextServices;
using Exception = System.Exception;

namespace ElvaZa.CS.Ribbon
{
    [ComVisible(true)]
    public partial class SSIAnalysisToolsRibbon : IRibbonExtensibility
    {
        #region Private Variables
        /// <summary>
        /// Set in Ribbon_Load and used for every InvalidateControl call in this class. It is null
        /// until the ribbon has loaded, so code that invalidates controls relies on Office having
        /// called Ribbon_Load first.
        /// </summary>
        private IRibbonUI _ribbon;
        /// <summary>
        /// Caches the last answer given by the license-key visibility callback. While it is true,
        /// each click that passes the license check invalidates that button, so the ribbon asks
        /// again and can hide it once a key of a recognized format is stored.
        /// </summary>
        private bool _enterLicenseKeyButtonIsVisible;
        /// <summary>
        /// Stays null until InitializeEventAggregator first runs. Being non-null is what marks the
        /// three subscriptions as done, so they are made exactly once per ribbon object.
        /// </summary>
        private IEventAggregator _eventAggregator;
        /// <summary>
        /// Resolved lazily on the first click that passes the license check, then reused. Handlers
        /// reached only through the dispatch switch can rely on it being set. The buttons handled
        /// before the license check never touch it.
        /// </summary>
        private IMSPHelper _mspHelper;

        /// <summary>
        /// Each member name must match a ribbon control id exactly, because the click handler
        /// parses control.Id into this enum by name with the default case-sensitive comparison.
        /// When parsing fails, the variable keeps the enum's default value, which is the first
        /// member, btnShowAll, so the position of that first member matters for unrecognized ids.
        /// </summary>
        private enum _ssiRibbonButtonNames
        {
            btnShowAll,

            btnGetDrivingPath,
            btnGetDrivenPath,
            btnGetBothPaths,
            btnOpenDirectionalPathToolForm,
            btnGetConnectingPath,
            btnOpenConnectingPathTool,

            btnDependencyTracer,
            btnIntegrityAudits,
            btn14PA,
            btnOpenDECMAudits,
            btnPostTaskStatus,
            btnOpenWatchlistTool,

            btnAdjustTaskEndDate,
            btnOpenTSVTool,
            btnOpenSRATool,

            btnOpenToolbox,
            btnGotoUniqueID,

            btnAddCommonPredecessor,
            btnAddCommonSuccessor,
            btnAddCommonPrefix,
            btnAddCommonSuffix,
            btnCopyOrPasteAssignments,

            btnRemoveRedundantLogicFromTheEntireProject,
            btnRemoveRedundantLogicFromSelectedTasks,
            btnMakeTextProperCase,
            btnReplaceText,
            btnTrimText,

            btnFindOnExcel,
            btnFilterExcelSheet,
            btnOpenExportTableData,

            btnToggleStatusBar,

            btnCobraBridgeTools,
            btnMPMBridgeTools,

            btnScheduleSanitizer,
            btnOpenUNCEFACT_XML_Tool,
            btnOpenSPDTool,

            btnEVPerformanceReports,
            btnBaselinePerformanceReport,
            btnGetQuickStats,
            btnOpenSubtasksTool,

            btnMultiProjectCommonSettings,
            btnIdentifyHandoffs,
            btnIntegrate,
            btnDistribute,
            btnIdentifyExternalDependencies,
            btnCheckForInvalidExternalDependencies,
            btnExternalDependencyConverter,
            btnSaveMasterProjectToNewLocation,
            btnLinkHandoffs,
            btnSyncRemoteProjects,
            btnRecordChanges,
            btnOpenChangeRecordingSettings,
            btnOpenChangeRecordingDetailsPane,
            btnMarkScheduleToRecordOnOpen,
            btnImportChanges,
            btnChangeTrackingHelp,
            btnSetupEnterpriseFields,
            btnCopyTask,
            btnPasteTask,

            btnOpenExampleProject,
            btnOpenOnlineHelp,
            btnOpenSSIAddinSettings,
            btnCheckForUpdates,
            btnEnterLicenseKey,
            btnOpenCasper,
            btnOpenLogsFolder,
            btnOpenTCSOutputFolder,
            btnSaveEnterpriseProjectsLocally
        }
        #endregion

        #region Constructors
        /// <summary>
        /// The constructor does no work. All collaborators are fetched later from Globals.ThisAddIn
        /// and its bootstrapper's container, on first use.
        /// </summary>
        public SSIAnalysisToolsRibbon()
        {
        }
        #endregion

        #region IRibbonExtensibility Members
        
        /// <summary>
        /// This method will create the ribbon using the SSIAnalysisToolsRibbon.xml file found
        /// in the Resources folder.  This file and methods correspond to each action perfomed by its controls.
        /// Don't change anything here unless you fully understand the xml file and addin's code behind if you 
        /// need to make changes either don't save the file after changing it or reset the file back to the original.
        /// Make a copy just in case if you need to make changes and know what you're doing.
        /// </summary>
        public string GetCustomUI(string ribbonID)
        {
            // Returns the same embedded XML whatever ribbonID Office passes. GetResourceText
            // matches the manifest resource name without regard to case and returns null when
            // nothing matches, so the resource name built from the XML file's namespace and folder
            // must match this string.
            return GetResourceText("ElvaZa.CS.Ribbon.SSIAnalysisToolsRibbon.xml");
        }
        #endregion


        #region Ribbon Events
        /// <summary>
        /// Stores the ribbon once it has been loaded.
        /// </summary>
        public void Ribbon_Load(IRibbonUI ribbonUI)
        {
            // Kept so later handlers can call InvalidateControl, which makes Office call that
            // control's get callbacks again, such as its label, image or visibility.
            _ribbon = ribbonUI;
        }

        /// <summary>
        /// Intercepts the copy command so the change recorder can inspect it.
        /// </summary>
        public void OnCopyIntercept(IRibbonControl control, ref bool cancelDefault)
        {
            // Setting cancelDefault to false lets Project's built-in copy still run after this
            // callback. The recorder inspects the copy only when it exists and is currently
            // recording, so copies made while not recording are ignored here.
            cancelDefault = false;
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;
            if (recorder != null && recorder.CurrentlyRecordingChanges)
            {
                recorder.CheckCopy();
            }
        }

        /// <summary>
        /// Intercepts the cut command, which is blocked while changes are being recorded.
        /// </summary>
        public void OnCutIntercept(IRibbonControl control, ref bool cancelDefault)
        {
            // Cut is refused only while recording is active. The message tells the user to copy
            // and then delete instead, so the copy part still passes through OnCopyIntercept and
            // CheckCopy.
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;
            if (recorder != null && recorder.CurrentlyRecordingChanges)
            {
                MessageBox.Show("The cut operation is not available while recording changes. If you would like to cut data, first copy and then delete it.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Setting cancelDefault to true stops Project's built-in cut from running after
                // this callback returns.
                cancelDefault = true;
                return;
            }

            cancelDefault = false;
        }

        /// <summary>
        /// Intercepts the paste command so the change recorder can inspect it.
        /// </summary>
        public void OnPasteIntercept(IRibbonControl control, ref bool cancelDefault)
        {
            // Same pattern as the copy intercept: the built-in paste is never cancelled here, and
            // CheckPaste runs only when a recorder exists and is recording.
            cancelDefault = false;
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;
            if (recorder != null && recorder.CurrentlyRecordingChanges)
            {
                recorder.CheckPaste();
            }
        }

        /// <summary>
        /// Click handler shared by the ribbon buttons. Dispatches to the tool matching the button's id.
        /// </summary>
        /// <param name="control">The clicked button.</param>
        public void OnSSIRibbonButtonClicked(IRibbonControl control)
        {
            // The parse result is not checked. An id that matches no member leaves buttonName at
            // the enum's default, btnShowAll, and the method carries on with that value.
            Enum.TryParse(control.Id, out _ssiRibbonButtonNames buttonName);

            // The buttons handled from here down to the license-key button return before the
            // license check. As a result, help, the example project, add-in settings, the logs
            // folder and key entry stay reachable even when the license check would fail. None of
            // them use _mspHelper.
            if (buttonName == _ssiRibbonButtonNames.btnChangeTrackingHelp)
            {
                Process.Start("https://help.example/analysis/change_tracking_group.htm");
                return;
            }

            if (buttonName == _ssiRibbonButtonNames.btnOpenExampleProject)
            {
                Utilities.CyraVikVBA.OpenExampleProject();
                return;
            }

            if (buttonName == _ssiRibbonButtonNames.btnOpenOnlineHelp)
            {
                Process.Start("https://help.example/analysis/index.htm");
                return;
            }

            if (buttonName == _ssiRibbonButtonNames.btnOpenSSIAddinSettings)
            {
                OpenSSIDialogView(BRASATEC_VSTO_Tool.AddinSettings, 0, true);
                // Invalidating the enterprise group after the settings dialog call makes the
                // ribbon re-run that group's callbacks, so a changed setting such as
                // AlwaysShowPWAToolsGroup can show or hide it.
                _ribbon.InvalidateControl("grpEnterprise");
                return;
            }

            if (buttonName == _ssiRibbonButtonNames.btnOpenLogsFolder)
            {
                OnOpenLogsFolderButtonClicked();
                return;
            }

            if (buttonName == _ssiRibbonButtonNames.btnEnterLicenseKey)
            {
                // Shows the key-entry form owned by the active window. The key button is then
                // invalidated so GetEnterLicesneKeyButtonVisibility runs again and hides the
                // button if the new key has a recognized format.
                Globals.ThisAddIn.Boostrapper.ShowEnterLicenseKeyForm(Globals.ThisAddIn.Application.ActiveWindow.Handle(), true);
                _ribbon.InvalidateControl(_ssiRibbonButtonNames.btnEnterLicenseKey.ToString());
                return;
            }

            // Every button handled below this point does nothing when this check returns false. No
            // message is shown from this method in that case.
            if (!Globals.ThisAddIn.Boostrapper.IsAldeTixOkayToUse(Globals.ThisAddIn.Application.ActiveWindow.Handle()))
            {
                return;
            }

            // When the key button was last reported visible, each licensed click invalidates it,
            // so the ribbon can hide it once a valid key has been stored some other way.
            if (_enterLicenseKeyButtonIsVisible)
            {
                _ribbon.InvalidateControl(_ssiRibbonButtonNames.btnEnterLicenseKey.ToString());
            }

            // Resolved only after the license check, so the helper is created on the first
            // licensed click and then reused by every later handler of this ribbon object.
            if (_mspHelper == null)
            {
                _mspHelper = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSPHelper>();
            }

            // Subscribes this ribbon to its aggregator events. Later calls return early, so
            // clicking many buttons never adds duplicate subscriptions.
            InitializeEventAggregator();

            if (buttonName == _ssiRibbonButtonNames.btnSaveEnterpriseProjectsLocally)
            {
                OnSaveEnterpriseProjectsLocallyClicked();
            }

            // When the active project's subproject info needs refreshing, it is refreshed before
            // any tool runs. A failed refresh returns false, which cancels this click entirely.
            if (_mspHelper.MultiProject.SubprojectInfoNeedsToBeRefreshed(_mspHelper.Application.ActiveProject) && !RefreshSubprojectList())
            {
                return;
            }

            // The dispatch switch maps each button to one of five kinds of action: a handler in
            // this class, a VBA-backed form in Utilities.CyraVikVBA, a task pane toggle, a toolbox
            // function run through RunToolboxFunction, or a dialog opened through
            // OpenSSIDialogView.
            switch (buttonName)
            {
                case _ssiRibbonButtonNames.btnShowAll:
                    OnShowAllButtonClicked();
                    break;
                // The three path buttons share one handler and differ only in direction:
                // Predecessors for the driving path, Successors for the driven path, and Both for
                // both.
                case _ssiRibbonButtonNames.btnGetDrivingPath:
                    OnGetDirectionalPathButtonClicked(DirectionalPathDirection.Predecessors);
                    break;
                case _ssiRibbonButtonNames.btnGetDrivenPath:
                    OnGetDirectionalPathButtonClicked(DirectionalPathDirection.Successors);
                    break;
                case _ssiRibbonButtonNames.btnGetBothPaths:
                    OnGetDirectionalPathButtonClicked(DirectionalPathDirection.Both);
                    break;
                case _ssiRibbonButtonNames.btnOpenDirectionalPathToolForm:
                    OpenDirectionalPathTool();
                    break;
                case _ssiRibbonButtonNames.btnGetConnectingPath:
                    OnGetConnectingPathButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenConnectingPathTool:
                    OpenConnectingPathTool();
                    break;
                case _ssiRibbonButtonNames.btnDependencyTracer:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.DependencyTracer);
                    break;
                case _ssiRibbonButtonNames.btnIntegrityAudits:
                    Utilities.CyraVikVBA.OpenBRASATECIntegrityAudits();
                    break;
                case _ssiRibbonButtonNames.btn14PA:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.FourteenPointAssessment);
                    break;
                case _ssiRibbonButtonNames.btnOpenDECMAudits:
                    Utilities.CyraVikVBA.OpenDECMAudits();
                    break;
                case _ssiRibbonButtonNames.btnPostTaskStatus:
                    Utilities.CyraVikVBA.OpenPostTaskStatusTools();
                    break;
                case _ssiRibbonButtonNames.btnOpenWatchlistTool:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.WatchList);
                    break;
                case _ssiRibbonButtonNames.btnAdjustTaskEndDate:
                    OnAdjustTaskEndDateButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenTSVTool:
                    Utilities.CyraVikVBA.OpenTSVTool();
                    break;
                case _ssiRibbonButtonNames.btnOpenSRATool:
                    OnScheduleRiskAnalysesButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenToolbox:
                    Utilities.CyraVikVBA.OpenToolbox();
                    break;
                case _ssiRibbonButtonNames.btnGotoUniqueID:
                    RunToolboxFunction(ToolboxFunction.GotoUniqueID);
                    break;
                // Predecessor and successor share one dialog, told apart only by the direction
                // placed in the dialog's parameters.
                case _ssiRibbonButtonNames.btnAddCommonPredecessor:
                    OnAddCommonDependencyButtonClicked(MSPDependencyDirection.Predecessor);
                    break;
                case _ssiRibbonButtonNames.btnAddCommonSuccessor:
                    OnAddCommonDependencyButtonClicked(MSPDependencyDirection.Successor);
                    break;
                case _ssiRibbonButtonNames.btnAddCommonPrefix:
                    RunToolboxFunction(ToolboxFunction.AddCommonPrefix);
                    break;
                case _ssiRibbonButtonNames.btnAddCommonSuffix:
                    RunToolboxFunction(ToolboxFunction.AddCommonSuffix);
                    break;
                case _ssiRibbonButtonNames.btnCopyOrPasteAssignments:
                    Utilities.CyraVikVBA.OpenCopyPasteAssignmentTool();
                    break;
                case _ssiRibbonButtonNames.btnRemoveRedundantLogicFromTheEntireProject:
                    RunToolboxFunction(ToolboxFunction.RemoveRedundantLogicFromEntireProject);
                    break;
                case _ssiRibbonButtonNames.btnRemoveRedundantLogicFromSelectedTasks:
                    RunToolboxFunction(ToolboxFunction.RemoveRedundantLogicFromSelectedTasks);
                    break;
                case _ssiRibbonButtonNames.btnMakeTextProperCase:
                    RunToolboxFunction(ToolboxFunction.MakeTextProperCase);
                    break;
                case _ssiRibbonButtonNames.btnReplaceText:
                    Utilities.CyraVikVBA.OpenFindAndReplaceTool();
                    break;
                case _ssiRibbonButtonNames.btnTrimText:
                    RunToolboxFunction(ToolboxFunction.TrimText);
                    break;
                case _ssiRibbonButtonNames.btnFindOnExcel:
                    Utilities.CyraVikVBA.FindOnExcelSheet();
                    break;
                case _ssiRibbonButtonNames.btnFilterExcelSheet:
                    Utilities.CyraVikVBA.FilterExcelSheet();
                    break;
                case _ssiRibbonButtonNames.btnOpenExportTableData:
                    Utilities.CyraVikVBA.OpenBRASATECExportTableDataForm();
                    break;
                case _ssiRibbonButtonNames.btnToggleStatusBar:
                    Globals.ThisAddIn.ElvaZa.StatusBar.ToggleStatusBar();
                    break;
                case _ssiRibbonButtonNames.btnCobraBridgeTools:
                    Utilities.CyraVikVBA.OpenCobraBridgeTools();
                    break;
                case _ssiRibbonButtonNames.btnMPMBridgeTools:
                    Utilities.CyraVikVBA.OpenMPMBridgeTools();
                    break;
                case _ssiRibbonButtonNames.btnScheduleSanitizer:
                    // Dialog tools in this switch pass offset 0, so OpenSSIDialogView centers them
                    // instead of using the offset-center helper.
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.ScheduleSanitizer, 0, false);
                    break;
                case _ssiRibbonButtonNames.btnOpenUNCEFACT_XML_Tool:
                    Utilities.CyraVikVBA.OpenUNCEFACTXML();
                    break;
                case _ssiRibbonButtonNames.btnOpenSPDTool:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.SPDGenerator, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnEVPerformanceReports:
                    Utilities.CyraVikVBA.OpenEVPerformanceReportTools();
                    break;
                case _ssiRibbonButtonNames.btnBaselinePerformanceReport:
                    Utilities.CyraVikVBA.OpenBaselinePerformanceReportTool();
                    break;
                case _ssiRibbonButtonNames.btnGetQuickStats:
                    Utilities.CyraVikVBA.OpenBRASATECQuickStatsForm();
                    break;
                case _ssiRibbonButtonNames.btnOpenSubtasksTool:
                    Utilities.CyraVikVBA.OpenQBDTools();
                    break;
                case _ssiRibbonButtonNames.btnMultiProjectCommonSettings:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.MultiProjectCommonSettings, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnIdentifyHandoffs:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.HandoffIdentifier, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnIntegrate:
                    Utilities.CyraVikVBA.OpenMultiProjectIntegrateTool();
                    break;
                case _ssiRibbonButtonNames.btnDistribute:
                    OnDistributeButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnIdentifyExternalDependencies:
                    OnExternalDependencyIdentifierButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnCheckForInvalidExternalDependencies:
                    OnCheckForInvalidExternalDependenciesClicked();
                    break;
                case _ssiRibbonButtonNames.btnExternalDependencyConverter:
                    OnExternalDependencyConverterButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnSaveMasterProjectToNewLocation:
                    OnSaveMasterProjectToNewLocationButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnLinkHandoffs:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.MasterProjectLinker, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnSyncRemoteProjects:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.SubprojectSyncer, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnRecordChanges:
                    OnRecordChangesButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenChangeRecordingSettings:
                    OnOpenChangeRecorderSettingsClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenChangeRecordingDetailsPane:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.ChangeRecorder);
                    break;
                case _ssiRibbonButtonNames.btnMarkScheduleToRecordOnOpen:
                    MarkScheduleForRecording();
                    break;
                case _ssiRibbonButtonNames.btnOpenTCSOutputFolder:
                    OnOpenTCSFilesFolder();
                    break;
                case _ssiRibbonButtonNames.btnImportChanges:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.ChangeImporter);
                    break;
                case _ssiRibbonButtonNames.btnSetupEnterpriseFields:
                    OpenSSIDialogView(BRASATEC_VSTO_Tool.EnterpriseFieldsPopulator, 0, true);
                    break;
                case _ssiRibbonButtonNames.btnCopyTask:
                    OnCopyTaskButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnPasteTask:
                    OnPasteTaskButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnCheckForUpdates:
                    OnCheckForUpdatesButtonClicked();
                    break;
                case _ssiRibbonButtonNames.btnOpenCasper:
                    OnSSITaskPaneButtonClicked(BRASATECTaskPaneType.CasperAI);
                    break;
            }
        }

        /// <summary>
        /// This method returns the image for the record changes button.
        /// The image returned is either the record or stop icon depending
        /// if changes are currently being tracked.
        /// </summary>
        /// <returns>The image's name</returns>
        public string GetRecordChangesButtonImage(IRibbonControl control)
        {
            // Returns built-in Office image names (imageMso ids). A recorder that has not been
            // created yet counts as not recording, so the record icon shows until recording
            // starts.
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;

            if (recorder == null || !recorder.CurrentlyRecordingChanges)
            {
                return "MacroRecord";
            }

            return "MacroRecorderStop";
        }

        /// <summary>
        /// This method returns the label for the record changes button.
        /// The label returned is either the record or stop changes
        /// if changes are currently being recorded.
        /// </summary>
        /// <returns></returns>
        public string GetRecordChangesButtonLabel(IRibbonControl control)
        {
            // Uses the same null rule as the image callback, so label and image always agree. Both
            // are re-read when btnRecordChanges is invalidated.
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;

            if(recorder == null || !recorder.CurrentlyRecordingChanges)
            {
                return "Record Changes";
            }

            return "Stop Recording";
        }

        /// <summary>
        /// This method determines the visibility of the enter license key button.
        /// It will be visible only if the license key doesn't follow the expected sequences.
        /// </summary>
        /// <param name="control">The enter license key button.</param>
        public bool GetEnterLicesneKeyButtonVisibility(IRibbonControl control)
        {
            // A key is accepted when it parses as a GUID or matches three dash-separated groups of
            // exactly four letters or digits. For example, "AB12-CD34-EF56" hides the button,
            // while "AB12-CD34" or "AB12_CD34_EF56" keeps it visible. The answer is also cached in
            // _enterLicenseKeyButtonIsVisible for the click handler.
            var app = Globals.ThisAddIn.BRASATECApp;
            if (Guid.TryParse(app.UserInfo.LicenseKey, out _) ||
                Regex.IsMatch(app.UserInfo.LicenseKey, @"^[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}-[a-zA-Z0-9]{4}$"))
            {
                _enterLicenseKeyButtonIsVisible = false;
                return false;
            }
            
            _enterLicenseKeyButtonIsVisible = true;
            return true;
        }

        /// <summary>
        /// This method determines whether or not the group should be visible.
        /// It will be visible if either connected to a PWA or if the setting to always show is enabled.
        /// </summary>
        /// <param name="control">The PWA Tools group control.</param>
        public bool GetPWAGroupVisibility(IRibbonControl control)
        {
            
            // The group is shown whenever Project is connected to Project Server, regardless of
            // the add-in setting.
            if (Globals.ThisAddIn.Application.IsConnectedToProjectServer())
            {
                return true;
            }

            // ElvaZa is null-checked because the ribbon can query visibility before
            // the add-in has created it.
            if (Globals.ThisAddIn.ElvaZa != null && Globals.ThisAddIn.ElvaZa.RibbonSettings.AlwaysShowPWAToolsGroup)
            {
                return true;
            }


            // Reached when Project is not connected and either the add-in object does not exist
            // yet or the always-show setting is off.
            return false;
        }
        #endregion

        #region Event Handlers
        ///<summary>
        ///This method will open the external dependency identifier tool form. This form allows
        ///users to update a project's external dependencies in bulk with live project dependencies
        ///or import new dependencies from their scopes that point to remote files.
        ///</summary>
        private void OnExternalDependencyIdentifierButtonClicked()
        {
            // The tool requires an active project with at least one inserted subproject. The null
            // test comes first, so Subprojects is never read on a missing project.
            if (Globals.ThisAddIn.Application.ActiveProject == null || Globals.ThisAddIn.Application.ActiveProject.Subprojects.Count == 0)
            {
                MessageBox.Show("This feature can only be used on Master Projects with inserted Subprojects linked to their source files.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Usage is recorded only after the precondition passes. The WinForms form is then
            // shown with the active window as its owner.
            Globals.ThisAddIn.ElvaZa.AddToolUsed(BRASATEC_VSTO_Tool.ExternalDependencyIdentifier);
            WinFrmExternalDependencyIdentifier.ShowForm(Globals.ThisAddIn.Application.ActiveWindow.Win32Window());
        }

        /// <summary>
        /// This method will open the save as dialog popup
        /// </summary>
        private void OnSaveMasterProjectToNewLocationButtonClicked()
        {
            // Same master-project precondition as the dependency identifier, read here through the
            // helper's Application.
            if (_mspHelper.Application.ActiveProject == null || _mspHelper.Application.ActiveProject.Subprojects.Count == 0)
            {
                MessageBox.Show("This feature can only be used on Master Projects with inserted Subprojects linked to their source files.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }


            var newPath = string.Empty;

            // If the folder dialog is cancelled or returns a blank name, newPath stays empty and
            // the save below is skipped.
            using (var dialog = new CommonOpenFileDialog("Browse new location to Save Master Project and Subprojects")
            {
                IsFolderPicker = true,
                
            })
            {
                if (dialog.ShowDialog() == CommonFileDialogResult.Ok)
                {
                    if (!string.IsNullOrWhiteSpace(dialog.FileName))
                    {
                        newPath = dialog.FileName;
                    }
                }
            }

            if (string.IsNullOrWhiteSpace(newPath))
            {
                return;
            }


            try
            {
                // The progress bar is shown before optimization starts and the save runs.
                // OptimizeEnd sits in finally, so it runs whether the save succeeds or throws. The
                // catch shows a generic message and does not log the exception.
                CyraVik.Common.Forms.Views.ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.ActiveWindow.Handle(), FormRegionNames.FloatingProgressBar.ToString());

                _mspHelper.Optimizer.OptimizeStart(true);
                // Saves the active master project and its linked subprojects under newPath, the
                // folder the user picked in the dialog above.
                _mspHelper.MultiProject.SaveLinkedMasterProjectAs(Globals.ThisAddIn.Application.ActiveProject,newPath);
                MessageBox.Show("This Master Project and its subprojects were successfully saved to the new location", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            catch (Exception)
            {
                MessageBox.Show("An error occured while saving the Master Project and it's subprojects to a new location", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                _mspHelper.Optimizer.OptimizeEnd();
            }


        }

        private void OnSaveEnterpriseProjectsLocallyClicked()
        {
            OpenSSIDialogView(BRASATEC_VSTO_Tool.SaveEnterpriseProjectsLocally, 0, true);
        }

        private void OnOpenTCSFilesFolder()
        {
            // Opens the folder the change recorder writes its output files to. Process.Start with
            // a directory path opens it in the shell's file browser.
            Process.Start(BRASATECChangeRecorder2.GetTCSFileOutputDirectory(Globals.ThisAddIn.BRASATECApp).FullName);
        }

        /// <summary>
        /// Click event handler for the btnCheckForInvalidExternalDependencies. This method
        /// will determine if there are external dependencies that no longer point to a valid/open project.
        /// The ribbon button triggering this click event is enabled  on activation of a master project containing
        /// at least one insert subproject. A task sheet view and master project must be open to ensure a display of 
        /// tasks for the master project before task info can be retrieved.
        /// </summary>
        private void OnCheckForInvalidExternalDependenciesClicked()
        {
            // A missing active project returns silently here, unlike the no-subproject case, which
            // shows an error.
            var masterProject = _mspHelper.Application.ActiveProject;
            if (masterProject == null)
            {
                return;
            }

            if (masterProject.Subprojects.Count == 0)
            {
                MessageBox.Show("This feature can only be used on Master Projects with linked Subprojects.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // The progress bar is shown before the scan of external task references begins.
            CyraVik.Common.Forms.Views.ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.ActiveWindow.Handle(), FormRegionNames.FloatingProgressBar.ToString());
            var invalidReferences = _mspHelper.MultiProject.GetInvalidExternalTaskReferences(masterProject, true);
            
            if (invalidReferences.Any())
            {
                // The file name combines the project name without extension, a fixed suffix and a
                // timestamp in yyyy-MM-dd HHmm format, so exports made in different minutes get
                // different names.
                var filepath = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()}_Invalid_External_Task_References_{DateTime.Now:yyyy-MM-dd HHmm}.xlsx";
                // Output goes under the user's app-data directory in Exports\Invalid External Task
                // References. The directory is created on demand below.
                filepath = Path.Combine(Globals.ThisAddIn.BRASATECApp.SSIUserAppDataDirectory, "Exports", "Invalid External Task References", filepath);
                var info = new FileInfo(filepath);
                if (!info.Directory.Exists)
                {
                    info.Directory.Create();
                }

                var helper = Globals.ThisAddIn.Boostrapper.Container.Resolve<ISSIExcelHelper>();
                // The package writes one sheet built from the reference list, saves it, and opens
                // the file with its associated application. The using block disposes the package
                // afterwards.
                using (var pkg = new ExcelPackage(info))
                {
                    helper.CreateExcelSheetFromList(invalidReferences,pkg, "Invalid External Dependencies");
                    pkg.Save();
                    Process.Start(info.FullName);
                }
            }
            else
            {
                // Reached only when the list is empty. No file is written in that case.
                MessageBox.Show("Congratulations, no invalid external dependencies were found in this master project!", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        
        private void OnOpenLogsFolderButtonClicked()
        {
            // Opens the logger's directory in the shell, the same way the TCS output folder is
            // opened.
            Process.Start(Globals.ThisAddIn.BRASATECApp.Logger.LogDirectory.FullName);
        }

        /// <summary>
        /// Logic to handle the request to do schedule risk.
        /// </summary>
        private static void OnScheduleRiskAnalysesButtonClicked()
        {
            // Static because it uses no instance state. It records usage and then shows the risk
            // form owned by the active window, with no project precondition.
            Globals.ThisAddIn.ElvaZa.AddToolUsed(BRASATEC_VSTO_Tool.ScheduleRiskAnalysis);
            WinFrmSSIScheduleRiskTool.ShowForm(Globals.ThisAddIn.Application.ActiveWindow.Win32Window());
        }
        
        /// <summary>
        /// Event handler for open subproject info.  This event handler
        /// will open Distribute Projects menu button.
        /// </summary>
        private void OnDistributeButtonClicked()
        {
            // Distribute runs only when the active project has no inserted subprojects. Otherwise
            // the helper has already shown its warning, and nothing else happens.
            if (!ProjectHasNoLinkedSubprojects())
            {
                return;
            }
            Utilities.CyraVikVBA.OpenMultiProjectDistributeTool();
        }

        /// <summary>
        /// Marks a schedule to have change recording started the next time it is opened.
        /// </summary>
        private void MarkScheduleForRecording()
        {
            if (!ProjectHasNoLinkedSubprojects())
            {
                return;
            }

            // Applies only to projects without inserted subprojects, checked just above. A No
            // answer leaves the project untouched.
            var proj = Globals.ThisAddIn.Application.ActiveProject;

            if(MessageBox.Show("Would you like to mark this schedule for recording? This will prompt change recording to begin immediately the next time this schedule is opened.", "CyraVik", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
            {
                // The flag is written through both the add and the set call, and then the project
                // is saved, so it is stored with the file and read the next time the schedule
                // opens.
                proj.AddCustomProperty("ChangeRecord_RecordOnOpen", true);
                proj.SetCustomProperty("ChangeRecord_RecordOnOpen", true);

                Globals.ThisAddIn.Application.FileSave();
            }
        }
        
        /// <summary>
        /// Returns false when the refresh throws, which makes the click handler cancel the button's
        /// action. Events are turned off before the refresh and published on again on both the
        /// success and failure paths. Because the catch swallows the exception, OptimizeEnd after
        /// the try always runs.
        /// </summary>
        private bool RefreshSubprojectList()
        {
            _mspHelper.MultiProject.NotifyUserOfSubprojectRefresh();
            var eventAggregator = Globals.ThisAddIn.Boostrapper.Container.Resolve<IEventAggregator>();
            // TurnEventsOff is published before the optimizer starts and before the refresh. Each
            // exit path below publishes TurnEventsOn, so the pair always matches.
            eventAggregator.GetEvent<TurnEventsOff>().Publish();
            var success = true;
            _mspHelper.Optimizer.OptimizeStart(true);

            try
            {
                CyraVik.Common.Forms.Views.ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.ActiveWindow.Handle(), FormRegionNames.FloatingProgressBar.ToString());
                _mspHelper.MultiProject.RefreshSubprojectList(_mspHelper.Application.ActiveProject);
                // Events are turned back on whether or not the refresh succeeds.
                eventAggregator.GetEvent<TurnEventsOn>().Publish();
            }
            catch (Exception)
            {
                eventAggregator.GetEvent<TurnEventsOn>().Publish();
                MessageBox.Show("An error occured while trying to read subproject info.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                success = false;
            }

            _mspHelper.Optimizer.OptimizeEnd();

            if (success)
            {
                // The ready message appears only after a successful refresh. Failure has already
                // shown its own error.
                MessageBox.Show("CyraVik are now ready for use.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            return success;
        }

        #region External Dependency Converter

        /// <summary>
        /// Event handler for the EDC tool.
        /// Ensures the project is a master subproject and opens the edc tool.
        /// </summary>
        private void OnExternalDependencyConverterButtonClicked()
        {
            // The null-conditional chain treats a missing active project or a missing Subprojects
            // collection as zero subprojects, so both cases fall into the message branch.
            if((Globals.ThisAddIn.Application.ActiveProject?.Subprojects?.Count ?? 0) == 0)
            {
                MessageBox.Show("This feature can only be used in Master Projects with \"linked\" subprojects.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            OpenSSIDialogView(BRASATEC_VSTO_Tool.ExternalDependencyConverter, 0, true);
        }

        #endregion

        #region Show All
        /// <summary>
        /// If currently in a view that allows grouping and a group is applied, this function displays a Yes/No/Cancel
        /// dialog that ask if the user wishes to apply the group along with Show All.  This dialog also provides an
        /// option to remember this choice.  If "No", all tasks are displayed.  This "No" choice can be overridden from
        /// the SSIAnalysisTools Ribbon menu.
        /// </summary>
        /// <remarks></remarks>   
        private void OnShowAllButtonClicked()
        {
            // When the project has no group (CurrentGroup equals "No Group") or the active view
            // cannot group, Show All runs with false and no question is asked.
            var active = Globals.ThisAddIn.Application.ActiveProject;
            if (active.CurrentGroup == "No Group" || !active.GetActiveView().CanGroup())
            {
                active.ShowAll(false);
            }
            else
            {
                // While asking is enabled, the answer is handled later in OnAskToClearGroupClosed.
                // Otherwise the stored ClearGroupOnShowAll choice is applied straight away.
                if (Globals.ThisAddIn.ElvaZa.ShowAllSettings.AskToClearGroupOnShowAll)
                {
                    var parameters = new DialogParameters();
                    parameters.Add("Title", "Clear Group?");
                    parameters.Add("Question", "Do you want to clear the group view?");
                    // The memory yes/no dialog receives its title and question through parameters.
                    // Its callback reads the RememberChoice flag from the result.
                    ViewHelper.ShowDialogWindowCenter(FormRegionNames.MemoryYesNo.ToString(), parameters , r => OnAskToClearGroupClosed(r), true);
                }
                else
                {
                    active.ShowAll(Globals.ThisAddIn.ElvaZa.ShowAllSettings.ClearGroupOnShowAll);
                }
            }

        }

        private void OnAskToClearGroupClosed(IDialogResult obj)
        {
            var remember = obj.Parameters.GetValue<bool>("RememberChoice");

            // A remembered answer turns off future prompts before the result is checked. So with
            // RememberChoice set and a result other than Yes or No, later clicks stop asking and
            // use whatever ClearGroupOnShowAll already holds.
            if (remember)
            {
                Globals.ThisAddIn.ElvaZa.ShowAllSettings.AskToClearGroupOnShowAll = false;
            }

            // Trace: Yes with RememberChoice set stores ClearGroupOnShowAll true and turns asking
            // off, so later clicks on a grouped view call ShowAll(true) directly without a dialog.
            if(obj.Result == ButtonResult.Yes)
            {
                if (remember)
                {
                    Globals.ThisAddIn.ElvaZa.ShowAllSettings.ClearGroupOnShowAll = true;
                }

                Globals.ThisAddIn.Application.ActiveProject.ShowAll(true);
            }

            // No mirrors Yes: it stores false when remembered and calls ShowAll(false).
            if (obj.Result == ButtonResult.No)
            {
                if (remember)
                {
                    Globals.ThisAddIn.ElvaZa.ShowAllSettings.ClearGroupOnShowAll = false;
                }

                Globals.ThisAddIn.Application.ActiveProject.ShowAll(false);
            }
        }
        #endregion
        
        

        #region Get Common Dependency
        /// <summary>
        /// Event raised when either the Add Common Predecessor or Successor button is clicked.
        /// Opens the Get Common Dependency Tool
        /// </summary>
        /// <param name="direction">A logical value to evaluate the dependency direction</param>
        private void OnAddCommonDependencyButtonClicked(MSPDependencyDirection direction)
        {
            // The direction is passed under the key "DependencyCategory", which the
            // add-common-dependency dialog reads to know which side to add.
            var p = new DialogParameters();
            p.Add("DependencyCategory", direction);
            OpenSSIDialogView(BRASATEC_VSTO_Tool.AddCommonDependency, 0, false, p);
        }
        #endregion

        #region Toolbox Functions

        /// <summary>
        /// This function carries out the functionality for adding text and showing IDs using the
        /// Toolbox Singleton instance.  
        /// </summary>
        /// <param name="tbFunction">An Array of constants enclosed in an Enum. Each constant provides the
        /// Toolbox object with an indicator as to the function to be performed.</param>
        private void RunToolboxFunction(ToolboxFunction tbFunction)
        {
            // The toolbox is resolved from the container on each call, not cached like _mspHelper.
            var toolbox = Globals.ThisAddIn.Boostrapper.Container.Resolve<ISSIToolbox>();

            // Only the text-editing functions (prefix, suffix, trim and proper case) get an undo
            // transaction, named by the function's Description attribute. Redundant-logic removal
            // and GotoUniqueID run without one. The same condition guards the close below, and the
            // catch does not rethrow, so each opened transaction is closed even after an error.
            if (tbFunction != ToolboxFunction.RemoveRedundantLogicFromEntireProject && tbFunction != ToolboxFunction.RemoveRedundantLogicFromSelectedTasks && tbFunction != ToolboxFunction.GotoUniqueID)
            {
                _mspHelper.Application.OpenUndoTransaction(ExtentionMethods.DescriptionAttr(tbFunction));
            }

            try
            {
                // Prefix and suffix go through AddText, which prompts for the text and passes it
                // to the matching toolbox delegate. The other functions call the toolbox directly.
                switch (tbFunction)
                {
                    case ToolboxFunction.AddCommonPrefix:
                        AddText(true,toolbox.AddCommonPrefix);
                        break;
                    case ToolboxFunction.AddCommonSuffix:
                        AddText(false, toolbox.AddCommonSuffix);
                        break;
                    case ToolboxFunction.TrimText:
                        toolbox.TrimText();
                        break;
                    case ToolboxFunction.MakeTextProperCase:
                        toolbox.MakeTextProperCase();
                        break;
                    case ToolboxFunction.GotoUniqueID:
                        toolbox.GotoUniqueID();
                        break;
                    case ToolboxFunction.RemoveRedundantLogicFromEntireProject:
                    case ToolboxFunction.RemoveRedundantLogicFromSelectedTasks:
                        RemoveRedundantLogic(tbFunction, toolbox);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors are logged as message and stack trace, then reported with a generic
                // message. Execution continues to the transaction close below.
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured while running the toolbox function. See the log for details", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }


            // This condition must stay identical to the open condition above so that undo
            // transactions open and close in pairs.
            if (tbFunction != ToolboxFunction.RemoveRedundantLogicFromEntireProject && tbFunction != ToolboxFunction.RemoveRedundantLogicFromSelectedTasks && tbFunction != ToolboxFunction.GotoUniqueID)
            {
                _mspHelper.Application.CloseUndoTransaction();
            }
        }

        private void RemoveRedundantLogic(ToolboxFunction tbFunction, ISSIToolbox toolbox)
        {
            
            // Any answer other than Yes cancels before the progress bar appears or any task is
            // read.
            if (MessageBox.Show("You are about to remove redundant logic. This process could take several minutes, during which time you will not be able to access this project file. Would you like to continue?", "CyraVik", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }
           
            
            // The progress bar is shown before the tasks are collected and processed.
            CyraVik.Common.Forms.Views.ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.ActiveWindow.Handle(), FormRegionNames.FloatingProgressBar.ToString());

            Task[] tasks;
            // The selected-tasks function uses only the current selection. Otherwise every task of
            // the active project is passed to the toolbox.
            if (tbFunction == ToolboxFunction.RemoveRedundantLogicFromSelectedTasks)
            {
                tasks = Globals.ThisAddIn.Application.ActiveSelection.Tasks.ToArray();
            }
            else
            {
                tasks = Globals.ThisAddIn.Application.ActiveProject.Tasks.ToArray();
            }

            // Returns the list of removed dependencies. An empty result returns at once without
            // offering the log.
            var dependenciesRemoved = toolbox.RemoveRedundantLogic(Globals.ThisAddIn.Application.ActiveProject, tasks);

            if (dependenciesRemoved.Count == 0)
            {
                return;
            }
            
            if (MessageBox.Show("Redundant logic has been removed. Would you like to download the log?", "CyraVik", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
            {
                // The log is placed under the install directory in Exports\Redundant Logic and
                // named from the project name plus a timestamp. The time parts are not
                // zero-padded, so 9:05:07 yields "9-5-7".
                var filepath = Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, "Exports", "Redundant Logic", $"{Globals.ThisAddIn.Application.ActiveProject.Name}_Removed Dependencies_{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}_{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}.xlsx");
                var info = new FileInfo(filepath);
                if (!info.Directory.Exists)
                {
                    info.Directory.Create();
                }
                
                var helper = Globals.ThisAddIn.Boostrapper.Container.Resolve<ISSIExcelHelper>();
                using (var pkg = new ExcelPackage(info))
                {
                    helper.CreateExcelSheetFromList(dependenciesRemoved,pkg, "Removed Logic");
                    pkg.Save();
                    Process.Start(info.FullName);
                }
            }
            
            // The list is cleared after the optional export, whether or not the user chose to
            // download it.
            dependenciesRemoved.Clear();
        }

        /// <summary>
        /// This function asks for a string of text to add as a preffix or suffix and then appends that
        /// string to the currently selected cell(s) in a Project File.
        /// </summary>
        /// <param name="prefix">A logical value used to evaluate whether to append text to the beginning or end of
        /// cell value(s). True means that text will be appended to the beginning of the text of an selected
        /// cells.  False means that the Text appended to end.</param>
        private void AddText(bool prefix, Action<string> del)
        {
            var txt = string.Empty;
            // The dialog title comes from the Description attribute of the matching toolbox
            // function, and the prompt text depends on the prefix flag.
            var title = prefix ? ExtentionMethods.DescriptionAttr(ToolboxFunction.AddCommonPrefix) : ExtentionMethods.DescriptionAttr(ToolboxFunction.AddCommonSuffix);
            if (prefix)
            {
                txt = "Enter text to add to the beginning of each selected cells' text. \n\nNOTE - Add a space or character at the end of your prefix if needed";
            }
            else
            {
                txt = "Enter text to add to the end of each selected cells' text\n\nNOTE - Add a space or character at the start of your suffix if needed";
            }

            // The delegate runs only when the dialog returns OK, and it receives the input exactly
            // as typed, including an empty string. A null delegate is skipped by the
            // null-conditional call.
            var results = SSIInputBox.Show(title, txt, string.Empty);
            if (results.OK)
            {
                del?.Invoke(results.UserInput);
            }
        }
        #endregion

        #region Task Copy/Paste

        private void OnPasteTaskButtonClicked()
        {
            // CopiedTasks is filled by OnCopyTaskButtonClicked. An empty array means nothing has
            // been copied, so the paste stops here with an error.
            if (_mspHelper.ProjectServer.CopiedTasks.Length == 0)
            {
                MessageBox.Show("No task(s) are currently copied. To paste task(s), you must first copy at least one task using the Copy Tasks button",
                            "CyraVik", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                return;
            }

            var success = false;
            try
            {
                // The paste runs inside a named undo transaction with the optimizer started, so
                // the pasted tasks can be undone as one step.
                _mspHelper.Application.OpenUndoTransaction("Pasted Tasks");
                _mspHelper.Optimizer.OptimizeStart(false);
                _mspHelper.ProjectServer.PasteTasks();
                // Success is set only after PasteTasks returns, so the confirmation sound plays
                // only for a completed paste.
                success = true;
            }
            catch (Exception ex)
            {
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured while pasting task(s). See the log for details", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            if (success)
            {
                try
                {
                    // Sound failures are ignored so that a missing or broken sound never turns a
                    // successful paste into an error.
                    Globals.ThisAddIn.PlaySound("Pop_01");
                }
                catch
                {
                    // ignored
                }
            }

            // OptimizeEnd and CloseUndoTransaction run after the catch on both paths, so the
            // transaction opened above is closed even when the paste fails.
            _mspHelper.Optimizer.OptimizeEnd();
            _mspHelper.Application.CloseUndoTransaction();
        }

        private void OnCopyTaskButtonClicked()
        {
            // Stores a snapshot of the selected tasks in the shared helper, replacing any earlier
            // copy. A later paste reads this array. Sound errors are ignored, as in the paste
            // handler.
            _mspHelper.ProjectServer.CopiedTasks = Globals.ThisAddIn.Application.SelectedTasks();

            try
            {
                Globals.ThisAddIn.PlaySound("Pop_02");
            }
            catch
            {
            }
        }

        #endregion
        private void OnCheckForUpdatesButtonClicked()
        {
            // The tuple's first item says whether checking is allowed. The second holds the
            // message shown when it is not.
            var canCheckForUpdates = Globals.ThisAddIn.BRASATECApp.CanUserCheckForUpdates();
            if (canCheckForUpdates.Item1)
            {
                var d = new DialogParameters();
                // The updater dialog receives the active window's handle under "OwnerHandle".
                d.Add("OwnerHandle", Globals.ThisAddIn.Application.ActiveWindow.Handle());
                ViewHelper.ShowDialogWindowCenter(FormRegionNames.AldeTixUpdaterForm.ToString(), d, null, true);
            }
            else
            {
                MessageBox.Show(canCheckForUpdates.Item2, Globals.ThisAddIn.BRASATECApp.Name.DescriptionAttr(),
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #region Change Tracking

        /// <summary>
        /// Click handler for the record changes button
        /// </summary>
        public void OnRecordChangesButtonClicked()
        {
            // Recording can be toggled only on projects without inserted subprojects. The helper
            // warns and returns false otherwise.
            if (!ProjectHasNoLinkedSubprojects())
            {
                return;
            }

            ToggleChangeTracking();

            Globals.ThisAddIn.ElvaZa.AddToolUsed(BRASATEC_VSTO_Tool.ChangeRecorder);
            // The button is invalidated after toggling so its label and image callbacks re-read
            // the recorder state. When recording starts later from the setup dialog's callback,
            // ChangeTrackingStatePassed also invalidates the button if the recorder publishes its
            // state.
            _ribbon.InvalidateControl(_ssiRibbonButtonNames.btnRecordChanges.ToString());
        }

        /// <summary>
        /// Toggles the state of change tracking
        /// </summary>
        private void ToggleChangeTracking()
        {
            // The recorder is created lazily and stored on the add-in object, so the
            // cut/copy/paste intercepts and the ribbon callbacks all see this same instance.
            if(Globals.ThisAddIn.ElvaZa.ChangeRecorder == null)
            {
                Globals.ThisAddIn.ElvaZa.ChangeRecorder = Globals.ThisAddIn.Boostrapper.Container.Resolve<ISSIChangeRecorder>();
            }

            var changeRecorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;
            if (changeRecorder.CurrentlyRecordingChanges)
            {
                // Stopping also offers to download the changes tracked so far.
                changeRecorder.StopTrackingChanges();
                changeRecorder.AskToDownloadTrackedChanges(true);
            }
            else
            {
                // Setup is needed when no project has recorded changes yet, or when none of the
                // recorded entries belongs to the active project. For example, with changes
                // recorded only for project A, starting in project B shows the options dialog
                // first.
                var needsSetup = false;
                //Is this the first time they've had change tracking on while this project has been opened?
                if (changeRecorder.AllProjectChanges.Count == 0)
                {
                    needsSetup = true;
                }
                else if (changeRecorder.AllProjectChanges.FirstOrDefault(x => x.Project == Globals.ThisAddIn.Application.ActiveProject) == null)
                {
                    needsSetup = true; 
                }

                if (needsSetup)
                {
                    var param = new DialogParameters();
                    param.Add("CloseOnSave", true);
                    // The options dialog is opened with CloseOnSave set to true. Recording starts
                    // only when it returns OK, so cancelling leaves recording off.
                    ViewHelper.ShowDialogWindowCenter(FormRegionNames.ChangeRecorderOptions.ToString(), param, r =>
                    {
                        if(r.Result == ButtonResult.OK)
                        {
                            changeRecorder.StartTrackingChanges();
                        }
                    }, true);
                }
                else
                {
                    // A project that already has recorded changes starts recording at once and
                    // shows the recorder's message instead of the options dialog.
                    changeRecorder.StartTrackingChanges();
                    changeRecorder.DisplayChangeTrackingMessage();
                }
            }
        }

        /// <summary>
        /// Indicates if change tracking can be enabled or not
        /// </summary>
        /// <returns></returns>
        private bool ProjectHasNoLinkedSubprojects()
        {
            // Returns true when there is no active project, because a null Subprojects count makes
            // the comparison false. Returns false with a warning when any subproject is inserted.
            var returnVal = true;
            //Disable on open subprojects
            var currentProj = Globals.ThisAddIn.Application.ActiveProject;
            if(currentProj?.Subprojects?.Count > 0)
            {
                returnVal = false;
                MessageBox.Show("This feature cannot be used in a Project with inserted subprojects.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            return returnVal;
        }

        /// <summary>
        /// Click handler for the change recording settings button
        /// </summary>
        private void OnOpenChangeRecorderSettingsClicked()
        {
            if (!ProjectHasNoLinkedSubprojects())
            {
                return;
            }

            // Settings cannot change while recording is active. The user may stop recording, and
            // the settings then open. Answering No leaves both the recording and the settings
            // unchanged.
            var changeRecorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder;
            // Stop recording changes to prevent them getting captured.
            if (changeRecorder != null && changeRecorder.CurrentlyRecordingChanges)
            {
                if (MessageBox.Show("Settings cannot be adjusted while changes are currently being recorded. Would you Like to stop recording?", "CyraVik", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                {
                    changeRecorder.StopTrackingChanges();
                    OpenChangeRecorderSettingsView();
                }
            }
            else
            {
                OpenChangeRecorderSettingsView();
            }
        }

        /// <summary>
        /// Opens the change recorder settings view
        /// </summary>
        private void OpenChangeRecorderSettingsView()
        {
            // CloseOnSave is false here, unlike the setup path in ToggleChangeTracking. The dialog
            // opens centered because the offset is left at 0.
            var parameters = new DialogParameters();
            parameters.Add("CloseOnSave", false);
            OpenSSIDialogView(BRASATEC_VSTO_Tool.ChangeRecoderSettings, parameters:parameters);
        }

        #endregion

        #region SSI Task Panes

        /// <summary>
        /// Event handler for opening a SSITaskPane
        /// </summary>
        /// <param name="tpType">The type of taskpane to open</param>
        private void OnSSITaskPaneButtonClicked(BRASATECTaskPaneType tpType)
        {
            // Only the recorder and importer panes require a project without inserted subprojects.
            // The other panes toggle unconditionally.
            if (tpType == BRASATECTaskPaneType.ChangeRecorder || tpType == BRASATECTaskPaneType.ChangeImporter)
            {
                if (!ProjectHasNoLinkedSubprojects())
                {
                    return;
                }
            }

            // A null pane lookup is skipped. Toggling shows a hidden pane or hides a shown one,
            // and usage is recorded either way when the pane type maps to a tool.
            BRASATECTaskPane.GetBRASATECTaskPane(tpType)?.ToggleVisibility();
            var vstoTool = SSITaskPaneToVstoTool(tpType);
            if (vstoTool != null)
            {
                Globals.ThisAddIn.ElvaZa.AddToolUsed(vstoTool.Value);
            }
        }

        /// <summary>
        /// Converts the BRASATECTaskPaneType to the BRASATEC_VSTO_Tool type
        /// </summary>
        /// <param name="tpType">The BRASATECTaskPaneType</param>
        /// <returns>The BRASATEC_VSTO_Tool type if it exists</returns>
        private BRASATEC_VSTO_Tool? SSITaskPaneToVstoTool(BRASATECTaskPaneType tpType)
        {
            // Pane types without a mapping return null and are not recorded as used.
            switch (tpType)
            {
                case BRASATECTaskPaneType.DependencyTracer:
                    return BRASATEC_VSTO_Tool.DependencyTracer;
                case BRASATECTaskPaneType.WatchList:
                    return BRASATEC_VSTO_Tool.Watchlist;
                case BRASATECTaskPaneType.Toolbox:
                    return BRASATEC_VSTO_Tool.Toolbox;
                case BRASATECTaskPaneType.FourteenPointAssessment:
                    return BRASATEC_VSTO_Tool.FourteenPointAssessment;
                case BRASATECTaskPaneType.ChangeRecorder:
                    return BRASATEC_VSTO_Tool.ChangeRecorder;
                case BRASATECTaskPaneType.ChangeImporter:
                    return BRASATEC_VSTO_Tool.ChangeImporter;
                case BRASATECTaskPaneType.CasperAI:
                    return BRASATEC_VSTO_Tool.CasperAI;
                case BRASATECTaskPaneType.SubtasksTool:
                    return BRASATEC_VSTO_Tool.Subtasks;
            }

            return null;
        }

        #endregion

        #region Directional Path

        /// <summary>
        /// This method will get the connecting path between the currently selected tasks
        /// </summary>
        private void OnGetConnectingPathButtonClicked()
        {
            // The connecting path stores its output field under CP_TraceLogField. Usage is
            // recorded even when the user cancels the field selection.
            LaunchToolThatNeedsToWriteToField(BRASATEC_VSTO_Tool.ConnectingPathTool, "CP_TraceLogField", GetConnectingPathQuick);
            Globals.ThisAddIn.ElvaZa.AddToolUsed(BRASATEC_VSTO_Tool.ConnectingPathTool);
        }

        /// <summary>
        /// This method will get the directional path of the currently selected tasks
        /// </summary>
        private void OnGetDirectionalPathButtonClicked(DirectionalPathDirection dir)
        {
            // The direction is captured in a lambda so the shared launcher can run the path only
            // after a trace field is known.
            LaunchToolThatNeedsToWriteToField(BRASATEC_VSTO_Tool.DirectionalPathTool, "DP_TraceLogField", () => RunBasicDirectionalPath(dir));
            Globals.ThisAddIn.ElvaZa.AddToolUsed(BRASATEC_VSTO_Tool.DirectionalPathTool);
        }

        /// <summary>
        /// This method will run the native functions to launch directional path and connecting path
        /// </summary>
        /// <param name="tool">What tool we're opening to check for an already set trace field</param>
        /// <param name="customPropertyName">What the custom property holding our trace field is</param>
        /// <param name="afterFieldSetAction">What to do once we're sure we have a trace field set</param>
        private void LaunchToolThatNeedsToWriteToField(BRASATEC_VSTO_Tool tool, string customPropertyName, Action afterFieldSetAction)
        {

            var fieldHelper = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSPFieldHelper>();

            // The custom property holds the chosen field's constant as an integer, written below.
            // The empty default means no field has been chosen for this project yet.
            var trace = Globals.ThisAddIn.Application.ActiveProject.GetCustomProperty<string>(customPropertyName, "");
            // For the directional path only, an empty property falls back to the TraceTextLog
            // property before the user is asked.
            if (tool == BRASATEC_VSTO_Tool.DirectionalPathTool && string.IsNullOrWhiteSpace(trace))
            {
                //Some people don't have DirectionalPathLog set
                trace = Globals.ThisAddIn.Application.ActiveProject.GetCustomProperty<string>("TraceTextLog", "");
            }
            var canUse = true;
            if (string.IsNullOrWhiteSpace(trace))
            {
                // With no stored field, the user picks from the task text fields after the
                // custom-field list is refreshed. The choice is saved on the project so the prompt
                // does not repeat.
                var msg = $"This tool requires a text field to write to.{Environment.NewLine}{Environment.NewLine}Please confirm the text field you would like to use (You won't need to do this again on this project)."; 
                fieldHelper.RefreshCustomFields();
                var parameters = new DialogParameters();
                parameters.Add("Message", msg);
                parameters.Add("Fields",
                    fieldHelper.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
                ViewHelper.ShowDialogWindowCenter(FormRegionNames.SingleFieldSelector.ToString(), parameters, result =>
                {
                    if (result.Result == ButtonResult.Cancel)
                    {
                        canUse = false;
                    }
                    else
                    {
                        var res = result.Parameters.GetValue<IMSPField>("SelectedField").FieldConstant;
                        // The selected field's constant is stored via Convert.ToInt32 under the
                        // tool's property name.
                        Globals.ThisAddIn.Application.ActiveProject.AddCustomProperty(customPropertyName, Convert.ToInt32(res));
                    }
                }, true);
            }

            // canUse is read after the dialog call, so a cancel blocks the tool only if the
            // callback has run by this point.
            if (canUse)
            {
                afterFieldSetAction();
            }
        }
        
        /// <summary>
        /// Triggers the driving, driven, or both display of path
        /// </summary>
        /// <param name="dir"></param>
        private void RunBasicDirectionalPath(DirectionalPathDirection dir)
        {
            // Between 1 and 10 selected tasks are accepted. For example, 0 tasks or 11 tasks each
            // show an error and return before any settings change.
            var tasks = Globals.ThisAddIn.Application.SelectedTasks();
            if(tasks.Length == 0)
            {
                MessageBox.Show("No activities were selected. Please select at least one task to run the analysis on.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if(tasks.Length > 10)
            {
                MessageBox.Show("A maximum of 10 activites can be analyzed at a time. Please select no more than 10 activities and try again.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            var controller = Globals.ThisAddIn.Boostrapper.Container.Resolve<DirectionalPathController>();
            // The current settings are saved in memory, replaced with the basic configuration for
            // this direction, and restored by SetSavedConfiguration at the end. Because the catch
            // swallows exceptions, the restore runs on the error path too.
            controller.Settings.SaveConfigurationInMemory();
            // Usage is added straight to VSTOToolsUsed here, in addition to the AddToolUsed call
            // made by the button handler.
            Globals.ThisAddIn.ElvaZa.VSTOToolsUsed.Add(BRASATEC_VSTO_Tool.DirectionalPathTool);

            var optimizer = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSPOptimizer>();

            optimizer.OptimizeStart(false);
            try
            {
                controller.Settings.SetProject(Globals.ThisAddIn.Application.ActiveProject);
                controller.Settings.SetOptionsToBasicDirectionalPathConfiguration(dir);
                var dirPaths = new List<MultiDirectionalPath>();

                // One path is computed per selected task, in selection order. Only the first is
                // shown in the schedule.
                foreach (var tsk in tasks)
                {
                    dirPaths.Add(controller.GetDirectionalPath(tsk));
                }
                controller.ShowDirectionalPath(dirPaths[0]);

                // The out-of-sequence message is based on the first path only.
                if (dirPaths[0].HasNegativeDrivingSlack)
                {
                    DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
                }

                //Publish the event to add these to the DP left menu&try to open
                if (dirPaths.Count > 1)
                {
                    // With more than one path, the tool is opened (or left as it is if already
                    // open) and the whole list is published for it. A single path is disposed
                    // right after being shown.
                    var eAgg = Globals.ThisAddIn.Boostrapper.Container.Resolve<IEventAggregator>();
                    OpenDirectionalPathTool();
                    eAgg.GetEvent<DirectionalPathRanEvent>().Publish(dirPaths);
                }
                else
                {
                    dirPaths[0].Dispose();
                }

            }
            catch (Exception ex)
            {
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured while running the Directional Path Analysis", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The optimizer ends in finally, so it runs on the success, early-error and
                // caught-exception paths alike.
                optimizer.OptimizeEnd();
            }
            controller.Settings.SetSavedConfiguration();
        }

        /// <summary>
        /// This method opens the Directional Path tool
        /// </summary>
        private void OpenDirectionalPathTool()
        {
            // Keeps one instance of the tool open. The close callback removes it from
            // VSTOToolsOpen, so a later click can open it again. It is also the handler for
            // OpenDirectionalPathToolEvent.
            if (Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Contains(BRASATEC_VSTO_Tool.DirectionalPathTool))
            {
                return;
            }

            Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Add(BRASATEC_VSTO_Tool.DirectionalPathTool);
            Globals.ThisAddIn.ElvaZa.VSTOToolsUsed.Add(BRASATEC_VSTO_Tool.DirectionalPathTool);
            ViewHelper.ShowDialogWindowOffsetCenter(FormRegionNames.DirectionalPath.ToString(), .2, null, result =>
            {
                Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.DirectionalPathTool);
            }, false);
        }

        /// <summary>
        /// This method will get the connecting path between the two currently selected tasks.
        /// If not exactly two tasks are selected, the connecting path tool is opened instead.
        /// </summary>
        private void GetConnectingPathQuick()
        {
            // Any count other than exactly two opens the full tool instead. For example, 1 or 3
            // selected tasks open it, and 2 run the quick path.
            var tasks = Globals.ThisAddIn.Application.ActiveSelection.Tasks.ToArray();
            if (tasks.Length < 2 | tasks.Length > 2)
            {
                OpenConnectingPathTool();
                return;
            }

            var controller = Globals.ThisAddIn.Boostrapper.Container.Resolve<ConnectingPathController>();
            controller.Settings.SetProject(Globals.ThisAddIn.Application.ActiveProject);
            var optimizer = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSPOptimizer>();
            optimizer.OptimizeStart(false);

            try
            {
                // tasks[0] and tasks[1] are the first and second selected tasks. A null result
                // means no chain connects them.
                var path = controller.GetConnectingPath2(Globals.ThisAddIn.Application.ActiveProject, tasks[0], tasks[1]);
                if (path == null)
                {
                    MessageBox.Show("The two activities selected are not connected to each other through any chain. Try using different activities.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    controller.ShowConnectingPath(path);

                    if (path.HasNegativeDrivingSlack)
                    {
                        DependencyPathHelper.DisplayOutOfSequenceDependenciesMessage();
                    }
                }
            }
            catch (Exception ex)
            {
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                MessageBox.Show("An error occured.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // OptimizeEnd follows the catch, so it runs whether the path succeeds, is not found,
            // or throws.
            optimizer.OptimizeEnd();
        }

        /// <summary>
        /// Opens the connecting path settings for the currently selected tasks
        /// </summary>
        private static void OpenConnectingPathTool()
        {
            // Static version of the same single-instance guard used by OpenDirectionalPathTool.
            // Removal from the open set happens in the close callback.
            if (Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Contains(BRASATEC_VSTO_Tool.ConnectingPathTool))
            {
                return;
            }
            Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Add(BRASATEC_VSTO_Tool.ConnectingPathTool);
            Globals.ThisAddIn.ElvaZa.VSTOToolsUsed.Add(BRASATEC_VSTO_Tool.ConnectingPathTool);

            ViewHelper.ShowDialogWindowOffsetCenter(FormRegionNames.ConnectingPath.ToString(), .2, null, result =>
            {
                Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.ConnectingPathTool);
            }, false);
        }

        #endregion

        #region Adjust End Date

        /// <summary>
        /// Handles the click event for the adjust task end date button
        /// </summary>
        private void OnAdjustTaskEndDateButtonClicked()
        {
            // The picker receives the resolved settings, an initial date taken from the first
            // selected task, and an OkAction callback. Because CloseOnOk is false, the window
            // stays open after OK.
            var settings = Globals.ThisAddIn.Boostrapper.Container.Resolve<IDatePickerFormSettings>();
            var parameters = new DialogParameters();
            parameters.Add("Settings", settings);
            parameters.Add("ShowSettings", true);
            parameters.Add("ShowMoveControls", true);
            var initialDate = GetAdjustEndDateInitialDate(settings);
            parameters.Add("InitialDate", initialDate);
            //Keeps the window open after ok
            parameters.Add("CloseOnOk", false);
            //What to do when the dialog is closed
            parameters.Add("OkAction", new Action<IDialogResult>(OnSSIDatePickerClosed));
            OpenSSIDialogView(BRASATEC_VSTO_Tool.AdjustEndDate, parameters: parameters);
            
        }

        private void OnSSIDatePickerClosed(IDialogResult obj)
        {
            // Only a DateDialogResult with OK and a non-null date changes tasks. Any other result
            // only clears the open-tool entry below.
            if (obj is DateDialogResult castedResult)
            {
                if (castedResult.Result == ButtonResult.OK)
                {
                    if (castedResult.SelectedDate != null)
                    {
                        var optimizer = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSPOptimizer>();
                        // The undo transaction opens before the try and closes in finally with the
                        // optimizer, so the whole adjustment is one undo step even when it throws.
                        Globals.ThisAddIn.Application.OpenUndoTransaction("Adjust Finish Date");
                        try
                        {
                            optimizer.OptimizeStart(false);
                            // Applies the chosen date to the finish of every task in the current
                            // selection.
                            optimizer.Application.ActiveSelection.Tasks.AdjustFinishDates(castedResult.SelectedDate.Value);
                        }
                        finally
                        {
                            optimizer.OptimizeEnd();
                            Globals.ThisAddIn.Application.CloseUndoTransaction();
                        }
                    }
                }
            }

            // This runs on every call whatever the result, removing AdjustEndDate from the open
            // tools through the add-in's helper.
            Globals.ThisAddIn.ElvaZa.RemoveFromToolsOpen(BRASATEC_VSTO_Tool.AdjustEndDate);
        }

        private DateTime GetAdjustEndDateInitialDate(IDatePickerFormSettings settings)
        {
            // Today is the fallback when no task is selected or no settings were resolved.
            var date = DateTime.Today;
            Task selTask;
            try
            {
                // Project task collections are 1-based, so index 1 is the first selected task. Any
                // exception while reading it leaves selTask null, and today is returned.
                selTask = Globals.ThisAddIn.Application.ActiveSelection.Tasks[1];
            }
            catch(Exception)
            {
                selTask = null;
            }

            if (selTask != null && settings != null)
            {
                // The configured field's value is cast to string and parsed. If parsing fails,
                // TryParse sets date to DateTime.MinValue, and the task's Finish, converted
                // through its string form, replaces it.
                if (!DateTime.TryParse((string)selTask.GetField(settings.InitialDateField), out date))
                {
                    date = DateTime.Parse(selTask.Finish.ToString());
                }
            }
            return date;
        }
        #endregion

        #region Open Special Tools
        /// <summary>
        /// Opens the dialog view that belongs to the given tool
        /// </summary>
        /// <param name="tool"></param>
        private void OpenSSIDialogView(BRASATEC_VSTO_Tool tool, double offset = 0, bool modalBool = false, IDialogParameters parameters = null, Action<IDialogResult> callbackAction = null)
        {
            // A second click while the tool's dialog is open does nothing, and the caller's
            // callback is not called.
            if (Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Contains(tool))
            {
                return;
            }

            // The tool is marked open and used before the view is shown.
            Globals.ThisAddIn.ElvaZa.AddToToolsOpen(tool);
            Globals.ThisAddIn.ElvaZa.AddToolUsed(tool);
            var viewName = GetViewNameFromToolName(tool);
            // The wrapper runs the caller's callback first and then removes the tool from the open
            // set. A tool therefore reopens only after its dialog reports a result.
            Action<IDialogResult> function = x =>
            {
                callbackAction?.Invoke(x);
                Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(tool);
            };

            // An offset of 0 shows the view centered. Any other value goes to the offset-center
            // helper, as the path tools do with 0.2.
            if (offset == 0)
            {
                ViewHelper.ShowDialogWindowCenter(viewName, parameters, function, modalBool);
            }
            else
            {
                ViewHelper.ShowDialogWindowOffsetCenter(viewName, offset, parameters,function, modalBool);
            }
        }

        /// <summary>
        /// Converts the enum BRASATEC_VSTO_Tool into a matching view
        /// </summary>
        /// <param name="tool"></param>
        /// <returns></returns>
        private string GetViewNameFromToolName(BRASATEC_VSTO_Tool tool)
        {
            // Each tool this class passes to OpenSSIDialogView has a case here. A new dialog tool
            // needs a case, or the view helper receives an empty view name.
            switch (tool)
            {
                case BRASATEC_VSTO_Tool.ScheduleSanitizer:
                    return FormRegionNames.ScheduleSanitizer.ToString();
                    
                case BRASATEC_VSTO_Tool.AdjustEndDate:
                    return FormRegionNames.SSIDatePicker.ToString();

                case BRASATEC_VSTO_Tool.SubprojectSyncer:
                    return FormRegionNames.SyncRemoteProjects.ToString();

                case BRASATEC_VSTO_Tool.MasterProjectLinker:
                    return FormRegionNames.MasterProjectLinker.ToString();

                case BRASATEC_VSTO_Tool.HandoffIdentifier:
                    return FormRegionNames.HandoffIdentifier.ToString();

                case BRASATEC_VSTO_Tool.MultiProjectCommonSettings:
                    return FormRegionNames.MultiProjectToolsCommonSettings.ToString();

                case BRASATEC_VSTO_Tool.MultiProjectIntegrate:
                    return FormRegionNames.IntegrateProjects.ToString();

                case BRASATEC_VSTO_Tool.MultiProjectDistribute:
                    return FormRegionNames.DistributeProjects.ToString();

                case BRASATEC_VSTO_Tool.ChangeRecoderSettings:
                    return FormRegionNames.ChangeRecorderOptions.ToString();

                // View names do not always match tool names. For example, the SPD generator opens
                // IPMDARExportView and saving enterprise projects opens ServerFileDownloader.
                case BRASATEC_VSTO_Tool.SPDGenerator:
                    return FormRegionNames.IPMDARExportView.ToString();

                case BRASATEC_VSTO_Tool.EnterpriseFieldsPopulator:
                    return FormRegionNames.SetupEnterpriseFields.ToString();

                case BRASATEC_VSTO_Tool.DirectionalPathTool:
                    return FormRegionNames.DirectionalPath.ToString();

                case BRASATEC_VSTO_Tool.ConnectingPathTool:
                    return FormRegionNames.ConnectingPath.ToString();

                case BRASATEC_VSTO_Tool.ExternalDependencyConverter:
                    return FormRegionNames.ExternalDependencyConverter.ToString();

                case BRASATEC_VSTO_Tool.AddinSettings:
                    return FormRegionNames.ElvaZaAddInSettings.ToString();

                case BRASATEC_VSTO_Tool.AddCommonDependency:
                    return FormRegionNames.AddCommonDependency.ToString();

                case BRASATEC_VSTO_Tool.SaveEnterpriseProjectsLocally:
                    return FormRegionNames.ServerFileDownloader.ToString();
            }

            return string.Empty;
        }
        #endregion Open Special Tools

        #endregion

        #region Helpers
        /// <summary>
        /// Scans the assembly's manifest resource names with an ordinal, case-insensitive
        /// comparison and returns the full text of the first match. Returns null when no name
        /// matches.
        /// </summary>
        private static string GetResourceText(string resourceName)
        {
            var asm = Assembly.GetExecutingAssembly();
            var resourceNames = asm.GetManifestResourceNames();
            for (var i = 0; i < resourceNames.Length; ++i)
            {
                if (string.Compare(resourceName, resourceNames[i], StringComparison.OrdinalIgnoreCase) == 0)
                {
                    using (var resourceReader = new StreamReader(asm.GetManifestResourceStream(resourceNames[i])))
                    {
                        if (resourceReader != null)
                        {
                            return resourceReader.ReadToEnd();
                        }
                    }
                }
            }
            return null;
        }
        
        /// <summary>
        /// Hooks up our event aggregator
        /// </summary>
        private void InitializeEventAggregator()
        {
            // The guard prevents duplicate subscriptions. Without it, each click would add another
            // subscription and each event would run its handler once per subscription.
            if (_eventAggregator != null)
            {
                return;
            }

            _eventAggregator = Globals.ThisAddIn.Boostrapper.Container.Resolve<IEventAggregator>();
            // Three subscriptions are made: recorder state changes refresh the record button,
            // progress-bar requests show the floating progress bar, and open requests show the
            // directional path tool.
            _eventAggregator.GetEvent<PassChangeTrackingStateEvent>().Subscribe(ChangeTrackingStatePassed);
            _eventAggregator.GetEvent<OpenFloatingProgressBarEvent>().Subscribe(OpenFloatingProgressBar);
            _eventAggregator.GetEvent<OpenDirectionalPathToolEvent>().Subscribe(OpenDirectionalPathTool);
        }

        #region Event Aggregator

        private void OpenFloatingProgressBar()
        {
            // Shows the floating progress bar centered on the active window, the same call the
            // long-running handlers in this class make directly.
            CyraVik.Common.Forms.Views.ViewHelper.ShowDialogWindowCenter(Globals.ThisAddIn.Application.ActiveWindow.Handle(), FormRegionNames.FloatingProgressBar.ToString());
        }

        /// <summary>
        /// Handler for passing change tracking state
        /// </summary>
        /// <param name="isActive"></param>
        private void ChangeTrackingStatePassed(bool isActive)
        {
            // The isActive value is not used. Invalidating the button is enough because its label
            // and image callbacks read the recorder's state directly.
            _ribbon.InvalidateControl(_ssiRibbonButtonNames.btnRecordChanges.ToString());
        }
        #endregion


        #endregion
    }
}
