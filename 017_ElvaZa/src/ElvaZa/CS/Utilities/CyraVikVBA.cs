/*
 * Runs VBA macros that live in the add-in's macro project files (BRASATEC_Tools.mpp, and
 * BRASATEC_EVTools.mpp for one tool) from the hosting Microsoft Project application. Each tool
 * method first calls OpenCyraVik, which loads the macro file from the install directory with its
 * window hidden, unless a project of that name is already open. The tool method then reads the
 * shared _brasatecFileOpen flag that OpenCyraVik has just set, and only when it is true calls
 * Application.Macro with a "File.mpp!Macro" name. The flag must be read straight after the open
 * call, since each call overwrites it. OpenExampleProject is separate: it opens a sample project
 * normally and never touches the flag.
 */
using Microsoft.Office.Interop.MSProject;
using System;
using Exception = System.Exception;
using System.IO;
using System.Windows.Forms;

namespace ElvaZa.CS.Utilities
{
    /// <summary>
    /// Stateless apart from _brasatecFileOpen. A new tool button follows the same pattern: call
    /// OpenCyraVik with the file name without extension, check the flag, then run the macro with
    /// the matching file prefix.
    /// </summary>
    public static class CyraVikVBA
    {

        #region Fields

        /// <summary>
        /// Set by OpenCyraVik on every call and read right after it by the caller. It is
        /// shared static state, so it reflects only the most recent open attempt, whichever file
        /// that was.
        /// </summary>
        private static bool _brasatecFileOpen;

        #endregion

        #region Private Methods

        /// <summary>
        /// Takes the macro file name without ".mpp". It only searches and opens; it never runs a
        /// macro. For "BRASATEC_Tools", it looks for an open project named "BRASATEC_Tools" or
        /// "BRASATEC_Tools.mpp", and if none is found it opens "BRASATEC_Tools.mpp" from the
        /// install folder.
        /// </summary>
        private static void OpenCyraVik(string BRASATECProjectFileName)
        {
            // The check comes first so a file that is already loaded is not opened a second time
            // on every button click.
            if (!CyraVikProjectFileIsOpen(BRASATECProjectFileName))
            {
                // Opening sets _brasatecFileOpen itself. It becomes false when the file is missing
                // from the install folder.
                OpenBRASATECProjectFile(BRASATECProjectFileName + ".mpp");
            }
            else
            {
                // A file that is already open counts as success as it stands. Its window is left
                // as it is and nothing is reloaded from disk.
                _brasatecFileOpen = true;
            }
        }

        /// <summary>
        /// Expects the name with its extension already appended. The file is always resolved
        /// against the install directory, never the current folder.
        /// </summary>
        private static void OpenBRASATECProjectFile(string fileName)
        {
            // For example, "BRASATEC_Tools.mpp" becomes "<install directory>\BRASATEC_Tools.mpp".
            string mppFilePath = Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, fileName);

            Microsoft.Office.Interop.MSProject.Application mspApp = Globals.ThisAddIn.Application;
            // Existence is checked before any call into Project. A missing file therefore produces
            // this add-in's own error message instead of an error dialog from Project.
            if (File.Exists(mppFilePath))
            {
                // Redrawing is paused across the open and the hide, so the macro file is loaded
                // without being drawn. It is switched back on after the flag is set.
                mspApp.ScreenUpdating = false;
                // The second argument opens the file read-write rather than read-only.
                // pjPromptPool, in the open-pool position, lets Project ask the user what to do if
                // the file is linked to a resource pool. The other options keep their defaults
                // through Type.Missing.
                mspApp.FileOpen(mppFilePath,
                                false,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                PjPoolOpen.pjPromptPool,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing,
                                Type.Missing);
                // Hides the newly opened macro file's window. Its macros stay available to
                // Application.Macro, and the user's active project stays in front.
                mspApp.WindowHide(mppFilePath);
                // Set only after both the open and the hide have returned.
                _brasatecFileOpen = true;
                mspApp.ScreenUpdating = true;
            }
            else
            {
                // The install folder is shown on its own line between the line breaks, so the user
                // can see where the file was expected.
                MessageBox.Show("Required BRASATEC Tools files could not be found in \n\"" + Globals.ThisAddIn.BRASATECApp.InstallDirectory + "\"\n.",
                                "BRASATEC Tools",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
                // Callers check this false value and skip their macro, so a missing file ends the
                // click after this one message.
                _brasatecFileOpen = false;
            }
        }

        /// <summary>
        /// Compares each open project's Name exactly and case-sensitively against the bare name and
        /// the name plus ".mpp". For example, "BRASATEC_Tools" matches a project named
        /// "BRASATEC_Tools.mpp", but not "brasatec_tools.mpp".
        /// </summary>
        private static bool CyraVikProjectFileIsOpen(string BRASATECProjectFileName)
        {
            bool isFileOpen = false;
            // Walks every project open in the application and stops at the first match. The order
            // of the Projects collection therefore does not change the result.
            foreach (Microsoft.Office.Interop.MSProject.Project mspFile in Globals.ThisAddIn.Application.Projects)
            {
                if (mspFile.Name == BRASATECProjectFileName || mspFile.Name == BRASATECProjectFileName + ".mpp")
                {
                    isFileOpen = true;
                    break;
                }
            }

            // Stays false when no projects are open or none match.
            return isFileOpen;
        }

        #endregion

        #region Public Methods


        #region BRASATEC Tools Buttons

        /// <summary>
        /// The first of the tool entry points. The string passed to Macro names the file and then
        /// the macro inside it, so the file part must match the name that OpenCyraVik loaded.
        /// </summary>
        public static void OpenBRASATECQuickStatsForm()
        {
            OpenCyraVik("BRASATEC_Tools");
            // Checked immediately after the open call, because the flag is static and the next
            // call overwrites it.
            if (_brasatecFileOpen)
            {
                // Runs inside Project. Whatever the macro does, such as showing a form, happens in
                // the VBA project of BRASATEC_Tools.mpp.
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_QuickStatsForm");
            }
        }

        public static void OpenBRASATECExportTableDataForm()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_ExportTableDataForm");
            }
        }

        public static void OpenBRASATECIntegrityAudits()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!OpenClassicIntegrityAudits");
            }
        }

        public static void Open14PointAssessment()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!Open14PointAssessment");
            }
        }

        public static void OpenDECMAudits()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!OpenDECMAudits");
            }
        }

        public static void TraceCurrentTaskDrivingPath()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_QuickTraceCurrent");
            }
        }

        public static void TraceLastTaskDrivingPath()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_QuickTraceLast");
            }
        }

        public static void OpenTraceToolsForm()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_TraceToolsForm");
            }
        }

        public static void ShowAllTasks()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_ShowAll");
            }
        }

        public static void OpenIntegrityAuditsTools()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_IntegrityForm");
            }
        }

        public static void OpenPostTaskStatusTools()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_StatusToolsFormSmall");
            }
        }

        public static void OpenBaselinePerformanceReportTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_RTEVForm");
            }
        }

        public static void AdjustTaskEndDate()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_Cal");
            }
        }

        public static void OpenWatchListTools()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_WatchListForm");
            }
        }

        public static void FindOnExcelSheet()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!FindOnExcel");
            }
        }

        public static void FilterExcelSheet()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!FilterExcelForMultipleTasks");
            }
        }

        public static void OpenToolbox()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_Toolbox");
            }
        }

        public static void AddCommonPredecessor()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                // This macro name includes a module qualifier, "BRASATEC_Toolbox.", before the
                // procedure name, unlike most of the calls around it.
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Toolbox.AddCommonPredecessor");
            }
        }

        public static void AddCommonSuccessor()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Toolbox.AddCommonSuccessor");
            }
        }

        public static void AddCommonPrefix()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                // No module qualifier is given here, so Project resolves the procedure name within
                // BRASATEC_Tools.mpp.
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!AddCommonPrefix");
            }
        }

        public static void AddCommonSuffix()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!AddCommonSuffix");
            }
        }

        public static void MakeSelectedCellsTextProperCase()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!MakeTextProperCase");
            }
        }

        public static void OpenFindAndReplaceTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!ReplaceSelectedText");
            }
        }

        public static void TrimSelectedCellsText()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!TrimSelectedText");
            }
        }

        public static void OpenSlackEvaporator()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!OpenSlackEvaporator");
            }
        }

        public static void OpenTSVTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_TSVForm");
            }
        }

        public static void OpenSRATool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_SRAForm");
            }
        }

        public static void OpenCopyPasteAssignmentTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_CopyAssignments");
            }
        }

        #endregion


        #region Bridge Tools Methods


        /// <summary>
        /// Follows the same open-check-run sequence against BRASATEC_Tools.mpp. Only the macro name
        /// differs from the other tools.
        /// </summary>
        public static void OpenCobraBridgeTools()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_CobraCSIForm");
            }
        }

        public static void OpenMPMBridgeTools()
        {
            // This is the one tool whose macro lives in BRASATEC_EVTools.mpp, so its open call and
            // macro prefix differ from the rest.
            OpenCyraVik("BRASATEC_EVTools");
            if (_brasatecFileOpen)
            {
                // The file prefix here has to stay in step with the name passed to OpenCyraVik
                // above. Otherwise the check could pass for one file while the macro is looked up
                // in the other.
                Globals.ThisAddIn.Application.Macro("BRASATEC_EVTools.mpp!BRASATEC_Show_CSIForm");
            }
        }

        public static void OpenEmpowerBridgeTools()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Open_EmpowerForm");
            }
        }

        public static void OpenUNCEFACTXML()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!OpenUNCEFACTXML");
            }
        }

        #endregion


        #region EV Performance Tools Methods


        public static void OpenEVPerformanceReportTools()
        {
            // The EV performance tool still loads BRASATEC_Tools.mpp, not BRASATEC_EVTools.mpp.
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_ShowMetrics");
            }
        }

        #endregion


        #region QBD Tools Methods


        public static void OpenQBDTools()
        {
            // Uses the same open-check-run sequence against BRASATEC_Tools.mpp.
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Open_QBD_ToolsForm");
            }
        }

        #endregion


        #region MPM Tools Methods

        /// <summary>
        /// The multi-project tools share the one macro file. Each method differs only in the
        /// form-showing macro it runs.
        /// </summary>
        public static void OpenMultiProjectIntegrateTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_IntegrateForm");
            }
        }

        public static void OpenMultiProjectDistributeTool()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_DistributeForm");
            }
        }

        public static void MultiProjectLinkIOs()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_LinkDependenciesForm");
            }
        }

        public static void MultiProjectIdentifyIOs()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_DependencyIDForm");
            }
        }

        public static void MultiProjectIdentifySubProject()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_SPIDForm");
            }
        }

        public static void MultiProjectSyncRemoteProjects()
        {
            OpenCyraVik("BRASATEC_Tools");
            if (_brasatecFileOpen)
            {
                Globals.ThisAddIn.Application.Macro("BRASATEC_Tools.mpp!BRASATEC_Show_SPSyncForm");
            }
        }

        #endregion


        #region Help Tools Methods

        /// <summary>
        /// Does not use OpenCyraVik or _brasatecFileOpen. The example file is opened as an ordinary
        /// visible project, and it is opened even if an example project is already loaded.
        /// </summary>
        public static void OpenExampleProject()
        {
            try
            {
                // For example, this gives "<install directory>\ExampleProject.mpp".
                string mppFilePath = Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, "ExampleProject.mpp");
                // There is no File.Exists check here. A missing file, or any other failure thrown
                // by FileOpenEx, is caught below. pjPromptPool is in the same open-pool position
                // as in OpenBRASATECProjectFile.
                Globals.ThisAddIn.Application.FileOpenEx(mppFilePath,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         PjPoolOpen.pjPromptPool,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing,
                                                         Type.Missing);
            }
            catch (Exception)
            {
                // Any exception from the open leads to this same message, which names
                // ExampleProject.mpp and the install folder.
                MessageBox.Show("The file \"ExampleProject.mpp\" could not be found in \"" + Globals.ThisAddIn.BRASATECApp.InstallDirectory + "\". Please ensure that the file is present in the installation directory and try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion


        #endregion
    }
}
