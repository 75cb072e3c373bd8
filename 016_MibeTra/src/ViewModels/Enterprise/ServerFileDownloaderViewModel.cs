/*
 * Saves a list of enterprise projects as local .mpp files through Microsoft Project. The browse
 * command fills EnterpriseProjects from the server browser. The save command opens each listed
 * project, saves its subprojects first, points the subprojects at those local copies, and then
 * saves the master. Paths already saved in one run are tracked so no file is written twice.
 * Commands are disabled while IsBusy is true, and four of them observe IsBusy so their enabled
 * state refreshes when it changes. Errors are logged and shown, and a finally block always
 * restores the busy flags and the progress bar.
 */
using MSProjectUtilities;
using MSProjectUtilities.Utilities;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using MibeTra.Models;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MSPProject = Microsoft.Office.Interop.MSProject.Project;

namespace MibeTra.ViewModels.Enterprise
{
    /// <summary>
    /// Viewmodel for the Save Enterprise Projects Locally dialog
    /// </summary>
    public class ServerFileDownloaderViewModel : MSProjectViewModelBase, IDialogAware
    {
        //----------------------------------------
        #region Fields
        //----------------------------------------
        private readonly IProjectServerFileBrowser _enterpriseProjectBrowser;
        /// <summary>
        /// Used here only for its logger in the save command's error handler.
        /// </summary>
        private readonly IAldeTix _ssiApp;
        private readonly IProgressKeeper _pk;

        private ObservableCollection<string> _enterpriseProjects;
        private string _outputFolderPath;
        /// <summary>
        /// True only while the save loop runs, so the view can show its saving message.
        /// </summary>
        private bool _isSavingEnterpriseProjects;


        private DelegateCommand _browseForEnterpriseProjectsCommand;
        private DelegateCommand _clearEnterpriseProjectsListCommand;
        private DelegateCommand _browseForOutputFolderCommand;
        private DelegateCommand _openOutputFolderCommand;
        private DelegateCommand _saveEnterpriseProjectsLocallyCommand;
        #endregion
        #region Events
        public event Action<IDialogResult> RequestClose;

        #endregion

        #region Properties

        public ObservableCollection<string> EnterpriseProjects
        {
            get => _enterpriseProjects;
            set
            {
                SetProperty(ref _enterpriseProjects, value);
            }
        }
        public string OutputFolderPath
        {
            get => _outputFolderPath;
            set
            {
                SetProperty(ref _outputFolderPath, value);
            }
        }

        /// <summary>
        /// This property determines whether or not the enterprise projects are in the process of being saved. Used as an indicator to show the correct message required for the Save Enterprise Projects Locally functionality
        /// </summary>
        /// <remarks>Downloading the file from the server is a time taking process so we need to show the progress indicator to indicate that the file are being saved</remarks>
        public bool IsSavingEnterpriseProjects
        {
            get => _isSavingEnterpriseProjects;
            set
            {
                SetProperty(ref _isSavingEnterpriseProjects, value);
            }
        }
        #endregion
        #region Constructor

        public ServerFileDownloaderViewModel(IMSPHelper mspHelper, IProjectServerFileBrowser enterpriseProjectBrowser, IAldeTix ssiApp, IProgressKeeper pk) : base(mspHelper)
        {
            Title = "Save Enterprise Proejcts Locally";
            _enterpriseProjectBrowser = enterpriseProjectBrowser;
            _ssiApp = ssiApp;
            _pk = pk;
            // The default output folder is "Enterprise Projects" at the root of drive C.
            OutputFolderPath = Path.Combine("C:\\", $"Enterprise Projects");

            // ObservesProperty makes Prism re-query CanExecute whenever IsBusy raises a change
            // notification.
            this.BrowseForEnterpriseProjectsCommand
                .ObservesProperty(() => IsBusy);

            this.ClearEnterpriseProjectsListCommand
                .ObservesProperty(() => IsBusy);

            this.BrowseForOutputFolderCommand
                .ObservesProperty(() => IsBusy);

            this.OpenOutputFolderCommand
                .ObservesProperty(() => IsBusy);
        }

        #endregion

        #region Commands
        /// <summary>
        /// The command is created on first access and then reused, so the ObservesProperty calls in
        /// the constructor attach to the same instance the view binds to.
        /// </summary>
        public DelegateCommand BrowseForEnterpriseProjectsCommand =>
            _browseForEnterpriseProjectsCommand ?? (_browseForEnterpriseProjectsCommand = new DelegateCommand(ExecuteBrowseForEnterpriseProjectsCommand, CanExecuteBrowseForEnterpriseProjectsCommand));

        void ExecuteBrowseForEnterpriseProjectsCommand()
        {
            // IsBusy disables the other commands while the server browser is open. The result
            // replaces the whole collection and does not add to it.
            IsBusy = true;
            List<string> projectsList = _enterpriseProjectBrowser.BrowseForEnterpriseProjects();
            EnterpriseProjects = new ObservableCollection<string>(projectsList);
            IsBusy = false;
        }

        bool CanExecuteBrowseForEnterpriseProjectsCommand() => !IsBusy;

        public DelegateCommand ClearEnterpriseProjectsListCommand =>
            _clearEnterpriseProjectsListCommand ?? (_clearEnterpriseProjectsListCommand = new DelegateCommand(ExecuteClearEnterpriseProjectsListCommand, CanExecuteClearEnterpriseProjectsListCommand));

        void ExecuteClearEnterpriseProjectsListCommand()
        {
            // The null check covers the state before any browse, when there is no collection yet.
            EnterpriseProjects?.Clear();
        }

        bool CanExecuteClearEnterpriseProjectsListCommand() => !IsBusy;


        public DelegateCommand BrowseForOutputFolderCommand =>
            _browseForOutputFolderCommand ?? (_browseForOutputFolderCommand = new DelegateCommand(ExecuteBrowseForOutputFolderCommand, CanExecuteBrowseForOutputFolderCommand));

        void ExecuteBrowseForOutputFolderCommand()
        {
            using (var dialog = new Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog())
            {
                dialog.IsFolderPicker = true;
                // Only an Ok result with a non-blank path is taken. Cancelling keeps the previous
                // folder.
                if (dialog.ShowDialog() == Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok && !(string.IsNullOrWhiteSpace(dialog.FileName)))
                {
                    OutputFolderPath = dialog.FileName;
                }
            }
        }
        bool CanExecuteBrowseForOutputFolderCommand() => !IsBusy;

        public DelegateCommand OpenOutputFolderCommand =>
            _openOutputFolderCommand ?? (_openOutputFolderCommand = new DelegateCommand(ExecuteOpenOutputFolderCommand, CanExecuteOpenOutputFolderCommand));

        void ExecuteOpenOutputFolderCommand()
        {
            // The folder is created if it is missing, so the shell opens an existing directory.
            var dInfo = new DirectoryInfo(OutputFolderPath);
            if(!dInfo.Exists)
            {
                dInfo.Create();
            }
            Process.Start(OutputFolderPath);
        }

        bool CanExecuteOpenOutputFolderCommand() => !IsBusy;

        public DelegateCommand SaveEnterpriseProjectsLocallyCommand =>
            _saveEnterpriseProjectsLocallyCommand ?? (_saveEnterpriseProjectsLocallyCommand = new DelegateCommand(ExecuteSaveEnterpriseProjectsLocallyCommand, CanExecuteSaveEnterpriseProjectsLocallyCommand));

        void ExecuteSaveEnterpriseProjectsLocallyCommand()
        {
            // Before any browse there is nothing to save, and the flags are left untouched.
            if (EnterpriseProjects == null)
            {
                return;
            }
            IsBusy = true;
            IsSavingEnterpriseProjects = true;
            _pk.Value = 0;
            // Max is the number of listed entries. Each entry advances the bar exactly once,
            // whether it is saved or skipped.
            _pk.Max = EnterpriseProjects.Count;

            try
            {
                // OptimizeEnd in the finally block pairs with this call, so it runs even after an
                // error.
                _mspHelper.Optimizer.OptimizeStart(true);
                // Full names of the projects open before the loop are taken here. Later, only
                // projects this loop opened are closed.
                var openProjs = new HashSet<string>(_mspHelper.Application.Projects.ToArray().Select(p => p.FullName));
                var alreadySaved = new HashSet<string>();

                foreach (var project in EnterpriseProjects)
                {
                    // The "<>\\" prefix of the server name is removed to form the local file name.
                    // For example, "<>\\Alpha" becomes "Alpha.mpp" in the output folder.
                    string pName = project.Replace("<>\\", "") ?? "";
                    pName += ".mpp";
                    string projPath = Path.Combine(OutputFolderPath, pName);

                    // A path already saved, as a duplicate entry or as an earlier master's
                    // subproject, is skipped but still counts for progress.
                    if(alreadySaved.Contains(projPath))
                    {
                        _pk.IncrementProgressValue();
                        continue;
                    }

                    ((Microsoft.Office.Interop.MSProject._MSProject)_mspHelper.Application).FileOpenEx(project, true, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, true, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, Microsoft.Office.Interop.MSProject.PjPoolOpen.pjDoNotOpenPool, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing);

                    // The project just opened is the active project, so its subprojects are
                    // handled before the master is saved.
                    if (_mspHelper.Application.ActiveProject.Subprojects.Count > 0)
                    {
                        foreach (Microsoft.Office.Interop.MSProject.Subproject subproj in _mspHelper.Application.ActiveProject.Subprojects)
                        {
                            string sName = subproj.SourceProject.Name.Replace("<>\\", "");
                            string sPath = sName + ".mpp";
                            sPath = Path.Combine(OutputFolderPath, sPath);
                            // Each subproject file is written once per run, even when several
                            // masters share it.
                            if (!alreadySaved.Contains(sPath))
                            {
                                _pk.Message = $"Saving {sName}...";
                                ((Microsoft.Office.Interop.MSProject._IProjectDoc)subproj.SourceProject).SaveAs(sPath, Microsoft.Office.Interop.MSProject.PjFileFormat.pjMPP, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing);
                                alreadySaved.Add(sPath);
                            }
                            // The path is reset for every master, even when the file was already
                            // saved, so each master points at the local copy before it is saved.
                            subproj.Path = sPath;
                        }
                    }

                    // The master is saved after its subprojects, so the file it writes refers to
                    // the local subproject paths.
                    _pk.Message = $"Saving {pName}...";
                    ((Microsoft.Office.Interop.MSProject._MSProject)_mspHelper.Application).FileSaveAs(projPath, Microsoft.Office.Interop.MSProject.PjFileFormat.pjMPP, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing);
                    alreadySaved.Add(projPath);

                    // Projects the user had open before the save stay open. Others are closed
                    // without saving, because they were just saved.
                    if (!openProjs.Contains(project))
                    {
                        ((Microsoft.Office.Interop.MSProject._MSProject)_mspHelper.Application).FileCloseEx(Microsoft.Office.Interop.MSProject.PjSaveType.pjDoNotSave, true, System.Type.Missing);
                    }

                    _pk.IncrementProgressValue();
                }

                System.Windows.Forms.MessageBox.Show("Done saving Enterprise Projects locally!", "Contoso Toolkit", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // The first failure ends the loop, so entries after it are not saved. The message
                // and stack trace are logged before the error box is shown.
                _ssiApp.Logger.Log(ex.Message);
                _ssiApp.Logger.Log(ex.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured while saving the Enterprise Projects", "Contoso Toolkit", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The reset runs on success and on failure, so the commands become available again
                // and the bar returns to zero.
                _mspHelper.Optimizer.OptimizeEnd();
                IsSavingEnterpriseProjects = false;
                IsBusy = false;
                _pk.Value = 0;
            }
        }

        bool CanExecuteSaveEnterpriseProjectsLocallyCommand() => !IsBusy;

        /// <summary>
        /// Returning true lets the dialog close at any time, including while a save is running.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
        }
        #endregion
    }
}
