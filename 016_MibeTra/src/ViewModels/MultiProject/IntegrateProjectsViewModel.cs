/*
 * Collects a list of subproject paths and hands it to an injected ISubprojectIntegrator. Paths
 * come either from local .mpp files chosen in a file dialog or from projects listed on a PWA
 * server. The constructor ties three commands to IsBusy, listens to its own PropertyChanged so
 * IsProjectServer can reshape the local-browse button, and fills StartFinishFields. PWA picks come
 * back through a dialog callback, and every add rebuilds ProjectFilePaths without duplicates.
 * Insertion checks the list and the date-field setting, runs the integrator between Optimizer
 * start and end calls, and reports the outcome in message boxes.
 */
using FontAwesome.WPF;
using Microsoft.WindowsAPICodePack.Dialogs;
using MSProjectUtilities;
using MSProjectUtilities.ProjectServer;
using Prism.Commands;
using Prism.Common;
using Prism.Events;
using Prism.Regions;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.TextServices;
using CyraVik.WPF.Extended.BRASATECListViewNS.Models;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Tools;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Media.Media3D;

namespace MibeTra.ViewModels.MultiProject
{
    /// <summary>
    /// Implements IDialogAware so the Prism dialog service can host it; CanCloseDialog returns
    /// true, so closing is never blocked here.
    /// </summary>
    public class IntegrateProjectsViewModel : MSProjectViewModelBase, IDialogAware
    {
        #region EventHandling
        public event Action<IDialogResult> RequestClose;
        #endregion

        #region Injected Properties
        private readonly IEventAggregator _ea;
        private readonly IRegionManager _rm;
        /// <summary>
        /// Supplies Name, shown through DescriptionAttr as a message box caption, and the Logger
        /// used when a PWA query or an integration throws.
        /// </summary>
        private readonly IAldeTix _app;
        #endregion

        #region Backing Variables
        /// <summary>
        /// Backing store for SubprojectIntegrator, whose IntegrateSettings give ShowAlerts,
        /// CopySubprojectDates and SelectedStartFinishField to the insert command.
        /// </summary>
        private ISubprojectIntegrator _spIntegrator;
        private bool _isProjectServer;
        /// <summary>
        /// Can hold local full paths and PWA project names prefixed with "&lt;&gt;\" side by side;
        /// after each add it is replaced by a new instance rather than edited in place.
        /// </summary>
        private ObservableCollection<string> _projectFilePaths = new ObservableCollection<string>();
        private int _browseForLocalProjectsButtonColumnSpan;
        private string _browseForLocalProjectsButtonText;
        private ObservableCollection<StartFinishFields> _startFinishFields = new ObservableCollection<StartFinishFields>();
        /// <summary>
        /// True only while the integrator call and its Optimizer bracket run.
        /// </summary>
        private bool _isInserting;
        #endregion

        #region Commands
        private DelegateCommand _browseForNormalProjectsCommand;
        private DelegateCommand _browseForPWAProjectsCommand;
        private DelegateCommand _insertSubprojectsCommand;
        private DelegateCommand _clearSubprojectsListCommand;
        #endregion

        /// <summary>
        /// The order matters: commands are created and told to observe IsBusy, then the handler is
        /// attached, and only then is IsProjectServer set, so that assignment can shape the browse
        /// button.
        /// </summary>
        public IntegrateProjectsViewModel(IMSPHelper mspHelper, IEventAggregator ea, IRegionManager rm, IAldeTix app, ISubprojectIntegrator spIntegrator) 
            : base(mspHelper)
        {
            this.Title = "Integrate Subprojects";
            this._ea = ea;
            this._rm = rm;
            this._app = app;
            this.SubprojectIntegrator = spIntegrator;
            this.IsBusy = false;

            #region Command Property Setters

            // ObservesProperty makes each command re-check CanExecute whenever IsBusy raises a
            // change. The PWA browse command is not observed, because its CanExecute always
            // returns true.
            this.BrowseForNormalProjectsCommand.ObservesProperty(() => this.IsBusy);
            this.InsertSubprojectsCommand.ObservesProperty(() => this.IsBusy);
            this.ClearSubprojectsListCommand.ObservesProperty(() => this.IsBusy);

            #endregion

            this.PropertyChanged += IntegrateProjectsViewModel_PropertyChanged;
            this.IsProjectServer = this._mspHelper.Application.IsConnectedToProjectServer();
            // Needed when the value does not change. If the Project application is not connected,
            // false equals the field's default, SetProperty raises nothing, and only this explicit
            // raise gets span 3 and the file-browse text applied.
            this.RaisePropertyChanged(nameof(this.IsProjectServer));

            this.PopulateFields();
        }

        #region Methods

        /// <summary>
        /// Fills StartFinishFields with every value of the StartFinishFields enum except those
        /// whose name contains "Baseline".
        /// </summary>
        private void PopulateFields()
        {
            // Clearing first means a repeated call rebuilds the list instead of doubling it.
            this.StartFinishFields.Clear();

            var fields = ((StartFinishFields[])Enum.GetValues(typeof(StartFinishFields))).ToList();

            this.StartFinishFields.AddRange(fields.Where(f => !f.ToString().Contains("Baseline")));
        }

        /// <summary>
        /// Reacts only to IsProjectServer; changes to other properties pass through it with no
        /// effect.
        /// </summary>
        private void IntegrateProjectsViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(this.IsProjectServer))
            {
                this.HandleIsProjectServerPropertyChanged();
            }
        }

        /// <summary>
        /// Sets the button's column span and caption from IsProjectServer, and attaches the handler
        /// again once both are set.
        /// </summary>
        private void HandleIsProjectServerPropertyChanged()
        {
            //prevent infinite recursion
            this.PropertyChanged -= IntegrateProjectsViewModel_PropertyChanged;

            if (this.IsProjectServer)
            {
                // Connected gives span 1 and the local-network caption; not connected gives span 3
                // and the plain file caption.
                this.BrowseForLocalProjectsButtonColumnSpan = 1;

                this.BrowseForLocalProjectsButtonText = "Browse Local Network Projects";
            }
            else
            {
                this.BrowseForLocalProjectsButtonColumnSpan = 3;

                this.BrowseForLocalProjectsButtonText = "Browse for Project Files";
            }

            this.PropertyChanged += IntegrateProjectsViewModel_PropertyChanged;
        }
        #endregion

		#region Properties

        public ISubprojectIntegrator SubprojectIntegrator { get => this._spIntegrator; set => this.SetProperty(ref _spIntegrator, value); }

        public bool IsProjectServer { get => this._isProjectServer; set => this.SetProperty(ref _isProjectServer, value); }

        public ObservableCollection<string> ProjectFilePaths { get => this._projectFilePaths; set => this.SetProperty(ref _projectFilePaths, value); }

        public int BrowseForLocalProjectsButtonColumnSpan { get => this._browseForLocalProjectsButtonColumnSpan; set => this.SetProperty(ref _browseForLocalProjectsButtonColumnSpan, value); }

        public String BrowseForLocalProjectsButtonText { get => this._browseForLocalProjectsButtonText; set => this.SetProperty(ref _browseForLocalProjectsButtonText, value); }

        public ObservableCollection<StartFinishFields> StartFinishFields { get => this._startFinishFields; set => this.SetProperty(ref _startFinishFields, value); }

        public bool IsInserting { get => this._isInserting; set => this.SetProperty(ref _isInserting, value); }
        #endregion

        #region Commands
        /// <summary>
        /// Provides the BrowseForNormalProjects command.
        /// </summary>
        public DelegateCommand BrowseForNormalProjectsCommand
        {
            get
            {
                return this._browseForNormalProjectsCommand ?? (this._browseForNormalProjectsCommand = new DelegateCommand(
                    this.ExecuteBrowseForNormalProjectsCommand,
                    this.CanExecuteBrowseForNormalProjectsCommand
                ));
            }
        }

        /// <summary>
        /// Opens a file dialog filtered to .mpp and merges the chosen paths into the list. IsBusy
        /// is set during the call, so the observing commands turn off until it ends.
        /// </summary>
        private void ExecuteBrowseForNormalProjectsCommand()
        {
            this.IsBusy = true;

            var selectedFiles = FileHelper.BrowseForSpecificFiles(".mpp", "Browse for Project files...");

            this.ProjectFilePaths.AddRange(selectedFiles);

            // Distinct uses ordinal, case-sensitive string equality. For example, {a.mpp} plus a
            // selection of {a.mpp, b.mpp} gives {a.mpp, b.mpp}, but "A.mpp" and "a.mpp" both stay.
            // The new collection raises a ProjectFilePaths change through SetProperty.
            this.ProjectFilePaths = new ObservableCollection<string>(this.ProjectFilePaths.Distinct());

            this.IsBusy = false;
        }

        private bool CanExecuteBrowseForNormalProjectsCommand()
        {
            return !this.IsBusy;
        }

        /// <summary>
        /// Provides the BrowseForPWAProjects command.
        /// </summary>
        public DelegateCommand BrowseForPWAProjectsCommand
        {
            get
            {
                return this._browseForPWAProjectsCommand ?? (this._browseForPWAProjectsCommand = new DelegateCommand(
                        this.ExecuteBrowseForPWAProjectsCommand,
                        this.CanExecuteBrowseForPWAProjectsCommand
                ));
            }
        }

        /// <summary>
        /// With no server on the active profile, it offers the setup dialog and then stops without
        /// browsing, so the user must run the command again. Otherwise it opens the list dialog
        /// with a deferred loader.
        /// </summary>
        private void ExecuteBrowseForPWAProjectsCommand()
        {
            this.IsBusy = true;

            if (String.IsNullOrWhiteSpace(this._mspHelper.Application.Profiles.ActiveProfile.Server))
            {
                var result = System.Windows.Forms.MessageBox.Show("In order to browse for project files on the PWA server, you must enter your Server URL on the Setup Enterprise Data form. Would you like to do this now?",
                    this._app.Name.DescriptionAttr(), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                if (result == System.Windows.Forms.DialogResult.Yes)
                {
                    // Opened with no parameters and no callback, so nothing here reads its result.
                    ViewHelper.ShowDialogWindowCenter("SetupEnterpriseFields", null, null);
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Your PWA Server URL can be entered at anytime by clicking the \"Setup Enterprise Data\" button on the right side of the BRASATEC Analysis Tools Ribbon",
                        this._app.Name.DescriptionAttr(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
            }
            else
            {
                var dialogParams = new DialogParameters();

                var projectIcon = this.GetMSPProjectBitmapImage();
                string serverURL;
                try
                {
                    // Read again through Application.Application inside a try block. Any exception
                    // leaves it empty, which leads to the input box below.
                    serverURL = this._mspHelper.Application.Application.Profiles.ActiveProfile.Server;
                }
                catch (Exception)
                {
                    serverURL = string.Empty;
                }

                if (String.IsNullOrWhiteSpace(serverURL))
                {
                    // If the user cancels, serverURL stays empty and is still captured by the
                    // loader.
                    var result = SSIInputBox.Show("Server URL", "Please enter your PWA server URL");

                    if (result.OK)
                        serverURL = result.UserInput;
                }

                // The lambda delays the server query. The open dialog gets it as
                // "TimeConsumingTask" and decides when to call it, with serverURL and projectIcon
                // captured now.
                Func<ISSIListViewItemsSourceModel[]> listItems = () => LoadRealPWAFiles(serverURL, projectIcon);

                dialogParams.Add("TimeConsumingTask", listItems);
                // Matches the "Project Name" row key that LoadRealPWAFiles writes for each item.
                dialogParams.Add("ColumnName", "Project Name");

                ViewHelper.ShowDialogWindowCenter("BRASATECOpenDialog", dialogParams, this.OnOpenDialogClosed);
            }

            this.IsBusy = false;
        }
        /// <summary>
        /// Turns each PWA project into a list item holding four key/value rows. If the query
        /// throws, it shows an error, logs the message and stack trace, and returns an empty array;
        /// no projects also gives an empty array.
        /// </summary>
        private ISSIListViewItemsSourceModel[] LoadRealPWAFiles(string serverUrl, BitmapImage icon)
        {
            var items = new List<ISSIListViewItemsSourceModel>();

            var files = new List<PWAProjectDetails>();

            try
            {
                files = this._mspHelper.ProjectServer.GetEnterpriseProjectDetails(serverUrl);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("Unable to query the PWA server for project files.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);

                this._app.Logger.Log(ex.Message);

                this._app.Logger.Log(ex.StackTrace);

                return items.ToArray();
            }

            if (files.Count == 0)
            {
                return items.ToArray();
            }

            foreach (var item in files)
            {
                var nextItem = new BRASATECListViewItemsSourceModel()
                {
                    Name = item.Name,
                    Icon = icon,
                    KeyValuePairs = new ObservableCollection<Row>()
                };

                nextItem.KeyValuePairs.Add(new Row() { Column = "Project Name", Value = nextItem.Name });
                nextItem.KeyValuePairs.Add(new Row() { Column = "Checked Out?", Value = item.IsCheckedOut ? "Yes" : "No" });
                nextItem.KeyValuePairs.Add(new Row() { Column = "Checked Out By", Value = item.CheckedOutBy });
                // ToString with no format follows the current culture.
                nextItem.KeyValuePairs.Add(new Row() { Column = "Last Modified", Value = item.LastModified.ToString() });

                items.Add(nextItem);
            }

            return items.ToArray();
        }

        /// <summary>
        /// Finds the folder of the running assembly from CodeBase, then the first subfolder whose
        /// name contains "Images", then the first file there whose name contains "MSProject2013".
        /// Any exception on that path, such as no Images folder giving a null reference, returns
        /// null, so list items may have no icon.
        /// </summary>
        private BitmapImage GetMSPProjectBitmapImage()
        {
            var bitmap = new BitmapImage();
            bitmap.BeginInit();

            try
            {
                var assemblyPath = new Uri(Assembly.GetExecutingAssembly().CodeBase);

                var exePath = new FileInfo(assemblyPath.LocalPath);

                var exeDir = exePath.Directory;

                var subDirs = exeDir.GetDirectories().ToArray();

                var imagesDir = exeDir.GetDirectories().FirstOrDefault(x => x.Name.Contains("Images"));

                var file = imagesDir.GetFiles().FirstOrDefault(x => x.Name.Contains("MSProject2013"));

                bitmap.UriSource = new Uri(file.FullName, UriKind.Absolute);
            }
            catch (Exception)
            {
                return null;
            }

            // EndInit is reached only once UriSource is set; the failure path returns before it.
            bitmap.EndInit();

            return bitmap;
        }

        /// <summary>
        /// Reads the "Files" string array from the dialog result and does nothing if it is null.
        /// Each name gets the prefix, so "Alpha" becomes "&lt;&gt;\Alpha", and the list is then
        /// rebuilt without duplicates as in the local browse.
        /// </summary>
        private void OnOpenDialogClosed(IDialogResult obj)
        {
            var parameters = obj.Parameters;

            var result = parameters.GetValue<string[]>("Files");

            if (result != null)
            {
                var projects = new List<string>();
                foreach (var proj in result)
                {
                    projects.Add(@"<>\" + proj);
                }

                this.ProjectFilePaths.AddRange(projects);

                this.ProjectFilePaths = new ObservableCollection<string>(this.ProjectFilePaths.Distinct());
            }
        }

        /// <summary>
        /// Always true, which is why this command is left out of the IsBusy observation in the
        /// constructor.
        /// </summary>
        private bool CanExecuteBrowseForPWAProjectsCommand()
        {
            return true;
        }

        /// <summary>
        /// Provides the InsertSubprojects command.
        /// </summary>
        public DelegateCommand InsertSubprojectsCommand
        {
            get
            {
                return this._insertSubprojectsCommand ?? (this._insertSubprojectsCommand = new DelegateCommand(
                    this.ExecuteInsertSubprojectsCommand,
                    this.CanExecuteInsertSubprojectsCommand
                ));
            }
        }

        /// <summary>
        /// Checks two preconditions, then runs the integration with IsBusy and IsInserting set and
        /// reports the result.
        /// </summary>
        private void ExecuteInsertSubprojectsCommand()
        {
            if (ProjectFilePaths.Count < 1)
            {
                System.Windows.Forms.MessageBox.Show("You must browse for subproject files before being able to integrate.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);

                return;
            }

            // Only checked when date copying is on. Enum.IsDefined fails for any number that
            // matches no member of the enum, for example one cast from an int outside its values.
            if (SubprojectIntegrator.IntegrateSettings.CopySubprojectDates && !Enum.IsDefined(typeof(StartFinishFields), SubprojectIntegrator.IntegrateSettings.SelectedStartFinishField))
            {
                System.Windows.Forms.MessageBox.Show("Please select a Start/Finish field to copy the subproject dates from.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);

                return;
            }

            this.IsBusy = true;
            this.IsInserting = true;

            // The argument is the inverse of ShowAlerts, so ShowAlerts = false passes true.
            this._mspHelper.Optimizer.OptimizeStart(!this.SubprojectIntegrator.IntegrateSettings.ShowAlerts);

            // Stays null if the integrator throws, and the return after the cleanup then skips the
            // summary message.
            IntegrationResult result = null;

            try
            {
                var watch = Stopwatch.StartNew();

                // ToList hands the integrator a snapshot, so later changes to the bound collection
                // do not reach it.
                result = this.SubprojectIntegrator.IntegrateSubprojects(this.ProjectFilePaths.ToList());

                watch.Stop();
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("An error occured while trying to integrate subprojects. See the error log for details.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                this._app.Logger.Log(ex.Message);
                this._app.Logger.Log(ex.StackTrace);
            }

            // Runs after both a normal return and a caught exception, pairing it with
            // OptimizeStart before the flags are cleared.
            this._mspHelper.Optimizer.OptimizeEnd();

            this.IsInserting = false;
            this.IsBusy = false;

            if (result == null)
                return;

            if (result.IsSuccessful)
            {
                System.Windows.Forms.MessageBox.Show("Subproject integration complete.", "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
            else
            {
                // Lists each failed subproject on its own line under the header.
                System.Windows.Forms.MessageBox.Show("An error occured while trying to integrate subprojects. The following subprojects were not successfully integrated.\n" +
                    $"{String.Join(Environment.NewLine, result.FailedSubprojects)}"
                    , "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private bool CanExecuteInsertSubprojectsCommand()
        {
            return !this.IsBusy;
        }

        /// <summary>
        /// Provides the ClearSubprojectsList command.
        /// </summary>
        public DelegateCommand ClearSubprojectsListCommand
        {
            get
            {
                return this._clearSubprojectsListCommand ?? (this._clearSubprojectsListCommand = new DelegateCommand(
                    this.ExecuteClearSubprojectsListCommand,
                    this.CanExecuteClearSubprojectsListCommand
                ));
            }
        }

        /// <summary>
        /// Empties the same instance in place, unlike the browse paths, which swap in a new
        /// collection.
        /// </summary>
        private void ExecuteClearSubprojectsListCommand()
        {
            this.ProjectFilePaths.Clear();
        }

        private bool CanExecuteClearSubprojectsListCommand()
        {
            return !this.IsBusy;
        }
        #endregion

        #region required for Prism

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {	
        }

        /// <summary>
        /// Called on each opening, so custom fields deleted since the last opening are reloaded
        /// before the form uses them.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            //reload form fields in case any were deleted
            this._mspHelper.Fields.RefreshCustomFields();
        }
        #endregion
    }
}
