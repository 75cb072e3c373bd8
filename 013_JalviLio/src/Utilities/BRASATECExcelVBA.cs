/*
 * Runs VBA macros stored in an Excel add-in workbook that sits in the install directory. Every
 * public tool method ends in RunBRASATECExcelVBAMacro, which tries the macro, opens the add-in
 * workbook and retries once on failure, then shows a message box for either kind of failure. The
 * status and resource-loading tools first make sure their template sheet exists in the active
 * workbook. Failures are written to the app logger and turned into MacroResult values, so no
 * exception reaches callers.
 */
using CyraVik.MSExcel.Utilities;
using CyraVik.MSExcel.Utilities.Extensions;
using Prism.Ioc;
using JalviLio.ResourceLoading;
using JalviLio.StatusTurnaround;
using System;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Office.Interop.Excel;
using Workbook = Microsoft.Office.Interop.Excel.Workbook;
using Application = Microsoft.Office.Interop.Excel.Application;

namespace JalviLio.Utilities
{
    public class BRASATECExcelVBA
    {
        /// <summary>
        /// Full path of the add-in workbook, fixed at construction; it is used to open the workbook
        /// and in the not-found message.
        /// </summary>
        private string xlamFilePath;
        /// <summary>
        /// The qualifier in Application.Run calls, placed before an exclamation mark and the macro
        /// name, so Excel looks for the macro in the workbook opened from this file.
        /// </summary>
        public const string XLAM_FILE_NAME = "BRASATEC_ToolsForExcel.xlam";

        public BRASATECExcelVBA()
        {
            // The install directory is read once here, so a later change to it is not picked up by
            // this instance.
            xlamFilePath = System.IO.Path.Combine(Globals.ThisAddIn.BRASATECApp.InstallDirectory, XLAM_FILE_NAME);
        }

        #region Run Macro Methods For Different Tools
        public MacroResult OpenStatusWorkbookTool()
        {
            // Opens the add-in workbook up front and builds the status sheet only when that open
            // succeeded; the macro call below runs either way and reports its own error.
            if (TryToOpenXlam())
            {
                CreateWorkbookForTool(StatusTurnaroundUtilities.StatusSheetDocumentIsOpen, StatusTurnaroundUtilities.OpenXlamStatusSheetMasterTemplate);
            }  
            return RunBRASATECExcelVBAMacro("ShowStatusWorkbookTool");
        }

        public MacroResult OpenResourceLoadingWorkbookTool()
        {
            // Unlike the status tool, nothing is opened first; a missing add-in is only handled by
            // the retry inside the macro call.
            CreateWorkbookForTool(ResourceLoadingUtilities.ResourceLoadingDocumentIsOpen, ResourceLoadingUtilities.CreateResourceLoadingTemplate);
            return RunBRASATECExcelVBAMacro("ShowResourceLoadingWorkbookTool");
        }

        /// <summary>
        /// checkFunction decides from the active workbook whether the tool's document is already
        /// there; only when it returns false is createFunction called, and the worksheet it returns
        /// is activated so the macro that follows works on it.
        /// </summary>
        private void CreateWorkbookForTool(Func<Workbook, bool> checkFunction, Func<Worksheet> createFunction)
        {
            // Leaves cell edit mode first, because Excel rejects object-model changes while a cell
            // is being edited.
            if (Globals.ThisAddIn.Application.IsInEditMode())
            {
                Globals.ThisAddIn.Application.ExitEditMode();
            }
                       
            Workbook ActiveWorkbook = Globals.ThisAddIn.Application.ActiveWorkbook;

            if (!checkFunction.Invoke(ActiveWorkbook))
            {
                // The optimizer comes from the Prism container, and its OptimizeStart and
                // OptimizeEnd calls bracket the sheet creation; keep them paired.
                IMSEOptimizer MSEOptimizer = Globals.ThisAddIn.Boostrapper.Container.Resolve<IMSEOptimizer>();
                MSEOptimizer.OptimizeStart(false);
                createFunction.Invoke().Activate();
                MSEOptimizer.OptimizeEnd();
            }
        }

        public MacroResult FindSelectionInProject()
        {
            return RunBRASATECExcelVBAMacro("QuickFinder");
        }

        public MacroResult FilterProjectForSelection()
        {
            return RunBRASATECExcelVBAMacro("FilterProjectForSelected");
        }

        public MacroResult OpenLookupSettings()
        {
            return RunBRASATECExcelVBAMacro("OpenLookupSettings");
        }

        public MacroResult GetDataFromProject()
        {
            return RunBRASATECExcelVBAMacro("ProjectDataLookup");
        }

        public MacroResult OpenPerformanceReportsTool()
        {
            return RunBRASATECExcelVBAMacro("ShowPerformanceReportsTool");
        }
        #endregion Public Macro Methods

        #region Core Macro Methods
        /// <summary>
        /// Makes at most two attempts. The first assumes the add-in is already loaded; if it fails,
        /// the workbook is opened and the macro retried once. Example: the macro is missing from a
        /// loaded add-in, so the first run fails, the open succeeds, the retry fails, and the
        /// result is Error_Couldnt_Run_Macro. A failed open skips the retry.
        /// </summary>
        private MacroResult RunBRASATECExcelVBAMacro(string macroName)
        {
            MacroResult Result;

            if (TryToRunExcelVBAMacro(macroName))
            {
                Result = MacroResult.Success;
            }
            else if (TryToOpenXlam())
            {
                if (TryToRunExcelVBAMacro(macroName))
                {
                    Result = MacroResult.Success;
                }
                else
                {
                    Result = MacroResult.Error_Couldnt_Run_Macro;
                }
            }
            else
            {
                Result = MacroResult.Error_Couldnt_Open_XLAM;
            }

            // Success has no case in DisplayXlamError, so only the two error results show a
            // message.
            DisplayXlamError(Result);
            return Result;
        }
     
        private bool TryToOpenXlam()
        {
            Application xlApp = Globals.ThisAddIn.Application;

            try
            {
                // Any exception, a missing file included, ends in the catch; details go to the log
                // and the caller only sees false.
                xlApp.Workbooks.Open(xlamFilePath);
                return true;
            }
            catch (Exception ex)
            {
                Globals.ThisAddIn.BRASATECApp.Logger.Log("Could not open " + XLAM_FILE_NAME);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                return false;
            }
        }

        private bool TryToRunExcelVBAMacro(string macroName)
        {
            Application xlApp = Globals.ThisAddIn.Application;
            
            try
            {
                // Late-bound call to Application.Run through reflection with a single argument,
                // the macro name qualified by the add-in file name. Any value the macro returns is
                // ignored.
                Globals.ThisAddIn.Application.GetType().InvokeMember("Run",
                  BindingFlags.InvokeMethod, null, xlApp, new Object[] { XLAM_FILE_NAME + "!" + macroName });
                return true;
            }
            catch (Exception ex)
            {
                Globals.ThisAddIn.BRASATECApp.Logger.Log("Could not run " + macroName + " macro out of " + XLAM_FILE_NAME);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.Message);
                Globals.ThisAddIn.BRASATECApp.Logger.Log(ex.StackTrace);
                return false;
            }
        }

        private void DisplayXlamError(MacroResult r)
        {
            switch (r)
            {
                case MacroResult.Error_Couldnt_Open_XLAM:
                    MessageBox.Show(xlamFilePath + " could not be found. This file is necessary to run this operation.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    break;
                case MacroResult.Error_Couldnt_Run_Macro:
                    MessageBox.Show("An error occured when trying to complete this operation. Check the log files for details.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    break;
            }
        }
        #endregion
    }
}
