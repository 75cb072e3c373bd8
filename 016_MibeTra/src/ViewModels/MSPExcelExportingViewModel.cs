/*
 * Exports named collections of objects to an .xlsx workbook and opens it, using a folder that
 * defaults to the desktop. ExportDataToExcel resolves the file path and clears any old file
 * through CheckExcelFile. It then sets the busy flags and runs RunExportToExcel on a worker
 * thread. After the await it opens the workbook or shows a message, then clears the flags. The
 * IsBusy flag is shared with OpenExportsFolderCommand, which disables itself while an export runs.
 */
using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;
using System.Windows;
using System.Windows.Input;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Commands;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.FileServices;
using OfficeOpenXml;

namespace MibeTra.ViewModels
{
    /// <summary>
    /// Base class to provide bound form ViewModels with ability to generate data to be displayed in an excel document
    /// </summary>
    public abstract class MSPExcelExportingViewModel : MSProjectViewModelBase
    {
        #region Fields

        /// <summary>
        /// The helper builds each worksheet. The directory is both the export target and the folder
        /// the command opens.
        /// </summary>
        protected ISSIExcelHelper _xlHelper;
        protected DirectoryInfo _exportDirectory;
        private DelegateCommand _openExportsFolderCommand;

        #endregion Fields


        #region Constructors

        protected MSPExcelExportingViewModel(IMSPHelper mspHelper, ISSIExcelHelper xlHelper) : base(mspHelper)
        {
            _xlHelper = xlHelper;

            //  default the export directory to desktop
            _exportDirectory = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));

            // Prism re-raises CanExecuteChanged whenever IsBusy changes, so the command disables
            // during an export and re-enables afterwards.
            OpenExportsFolderCommand.ObservesProperty(() => IsBusy);
        }

        #endregion Constructors


        #region Commands

        public DelegateCommand OpenExportsFolderCommand
        {
            // Created on first access, which the constructor already triggers. Later reads return
            // the same instance.
            get { return _openExportsFolderCommand ?? (_openExportsFolderCommand = new DelegateCommand(() => ExecuteOpenExportsFolderCommand(), CanExecuteOpenExportsFolderCommand)); }
        }
        private  void ExecuteOpenExportsFolderCommand()
        {
            // The folder is created first so the shell opens an existing folder even if nothing
            // has been exported yet.
            if (!_exportDirectory.Exists)
            {   //  if the export folder doesn't exist, create it
                _exportDirectory.Create();
            }
            Process.Start(_exportDirectory.FullName);
        }

        private bool CanExecuteOpenExportsFolderCommand()
        {
            return !IsBusy;
        }

        #endregion


        #region Excel exporting

        private bool _isExporting;
        public bool IsExporting
        {
            get { return _isExporting; }
            set { SetProperty(ref _isExporting, value); }
        }

        protected async void ExportDataToExcel(Dictionary<string, IEnumerable<object>> worksheetInfo, string fileName)
        {
            string filePath;
            // ".xlsx" is appended here, so a fileName of "Tasks" becomes Tasks.xlsx under the
            // export directory. When GetSafePath returns false, the method ends without showing
            // anything.
            if (!FileHelper.GetSafePath(_exportDirectory.FullName, fileName + ".xlsx", out filePath))
            {   //  if we had to create a new directory and there was an issue, just return
                return;
            }

            FileInfo fi = new FileInfo(filePath);
            // False only when an existing file could not be deleted. In that case no flags are set
            // and nothing is written.
            if (CheckExcelFile(fi))
            {
                // Both flags stay set until the background export returns and the workbook open
                // has been attempted.
                IsBusy = true;
                IsExporting = true;
                if (await RunExportToExcelAsync(fi, worksheetInfo))
                {   //  if the the export was successful, open the file
                    try
                    {
                        // Opens the saved file with the default .xlsx handler. A failure here
                        // leaves the exported file in place and only reports that it couldn't be
                        // opened.
                        Process.Start(fi.FullName);
                    }
                    catch (Exception)
                    {
                        System.Windows.Forms.MessageBox.Show($"The data was exported to {fi.FullName}, but the file could not be opened.", "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }
                }
                else
                {   //  otherwise, handle the error
                    System.Windows.Forms.MessageBox.Show("An error occured while exporting data to excel.", "CyraVik", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
                IsExporting = false;
                IsBusy = false;
            }
        }
        /// <summary>
        /// Makes sure the directory exists and removes any old file so the new package starts
        /// empty. A failed delete, such as when the workbook is still open, shows a warning and
        /// returns false.
        /// </summary>
        private bool CheckExcelFile(FileInfo fi)
        {
            bool success = true;
            if (!fi.Directory.Exists)
            {   //  if the directory doesn't exist for some reason, create it
                fi.Directory.Create();
            }
            if (fi.Exists)
            {   //  if the file already exists, delete it
                try
                {
                    fi.Delete();
                }
                catch (Exception)
                {
                    System.Windows.Forms.MessageBox.Show($"An file named {fi.Name} is open and must be closed in order to run this operation.", "CyraVik for Microsoft Project", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    success = false;
                }
            }
            return success;
        }
        private Task<bool> RunExportToExcelAsync(FileInfo fi, Dictionary<string, IEnumerable<object>> worksheetInfo)
        {
            // The export runs off the UI thread. The caller's await resumes on its original
            // context before touching the flags or showing message boxes.
            return Task.Run(() => { return RunExportToExcel(fi, worksheetInfo); });
        }
        /// <summary>
        /// Each dictionary entry becomes one worksheet named by its key. Any exception, from a
        /// sheet or from Save, is turned into false so the caller shows its generic error.
        /// </summary>
        private bool RunExportToExcel(FileInfo fi, Dictionary<string, IEnumerable<object>> worksheetInfo)
        {
            try
            {
                using (ExcelPackage excelPackage = new ExcelPackage(fi))
                {
                    foreach (var item in worksheetInfo)
                    {
                        // Through dynamic, the helper overload is chosen at runtime from the
                        // value's actual type rather than from IEnumerable<object>.
                        dynamic data = Convert.ChangeType(item.Value, item.Value.GetType());
                        _xlHelper.CreateExcelSheetFromList(data, excelPackage, item.Key);
                    }
                    excelPackage.Save();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }


        #endregion Excel export
    }
}
