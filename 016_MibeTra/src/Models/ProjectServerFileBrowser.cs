/*
 * Lets the user pick enterprise projects from a Project Web App server and returns them as
 * prefixed path strings. BrowseForEnterpriseProjects first checks that the active Project profile
 * has a server URL and steers the user to setup if it does not. It then opens an open dialog whose
 * loading task calls LoadRealPWAFiles with that URL and an icon from GetMSPProjectBitmapImage.
 * LoadRealPWAFiles turns each server project into a list-view item with four labeled rows, and the
 * dialog's callback collects the chosen names. LoadDummyPWAFiles builds items of the same shape
 * from generated data.
 */
using CyraVik.Common.TextServices;
using MSProjectUtilities;
using MSProjectUtilities.ProjectServer;

using Prism.Services.Dialogs;

using CyraVik.Common;
using CyraVik.Common.Forms.Utilities;
using CyraVik.WPF.Extended.BRASATECListViewNS.Models;
using MibeTra.Views;

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Media.Imaging;
using System.Windows.Threading;

namespace MibeTra.Models
{
    public partial class ProjectServerFileBrowser : IProjectServerFileBrowser
    {
        /// <summary>
        /// Supplies the display name for message boxes, the logger for query failures and the
        /// install directory searched for the project icon.
        /// </summary>
        private readonly IAldeTix _brasatecApp;

        public ProjectServerFileBrowser(IMSPHelper mspHelper, IAldeTix brasatecApp)
        {
            _mspHelper = mspHelper;
            _brasatecApp = brasatecApp;
        }

        public List<string> BrowseForEnterpriseProjects()
        {
            var ret = new List<string>();
            // With no server in the active profile the method returns an empty list, whichever
            // button the user picks; the setup dialog only prepares a later call.
            if (string.IsNullOrWhiteSpace(_mspHelper.Application.Profiles.ActiveProfile.Server))
            {
                var enterPWAUrl = MessageBox.Show("In order to browse for project files on the PWA server, you must enter your Server URL on the Setup Enterprise Data form. Would you like to do this now?",
                    _brasatecApp.Name.DescriptionAttr(),
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question);

                if(enterPWAUrl == System.Windows.Forms.DialogResult.Yes)
                {
                    ViewHelper.ShowDialogWindowCenter("SetupEnterpriseFields");
                }
                else
                {
                    MessageBox.Show("Your PWA Server URL can be entered at anytime by clicking the \"Setup Enterprise Data\" button on the right side of the BRASATEC Analysis Tools Ribbon",
                            _brasatecApp.Name.DescriptionAttr(),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                }
                return ret;
            }
            var dialogParams = new DialogParameters();
            var projectIcon = GetMSPProjectBitmapImage();
            string serverURL;
            try
            {
                // The server is read again through a different path inside a try, so any failure
                // here becomes an empty string and falls through to the input box below.
                serverURL = _mspHelper.Application.Application.Profiles.ActiveProfile.Server;
            }
            catch (Exception)
            { 
                serverURL = string.Empty;
            }

            if (string.IsNullOrWhiteSpace(serverURL))
            {
                // If the user cancels, serverURL stays empty and is still handed to the loader.
                var popup = SSIInputBox.Show("Server URL", "Please enter your PWA server URL", "");
                if (popup.OK)
                {
                    serverURL = popup.UserInput;
                }
            }
            // The lambda is not run here; the dialog invokes it later, using serverURL and
            // projectIcon as captured at this point.
            dialogParams.Add("TimeConsumingTask", new Func<ISSIListViewItemsSourceModel[]>(() => LoadRealPWAFiles(serverURL, projectIcon)));
            // Matches the label of the first row each item gets in LoadRealPWAFiles.
            dialogParams.Add("ColumnName", "Project Name");
            ViewHelper.ShowDialogWindowCenter("BRASATECOpenDialog", dialogParams, new Action<IDialogResult>(obj =>
            {
                var files = obj.Parameters.GetValue<string[]>("Files");
                if (files != null)
                {
                    var temp = new List<string>();
                    foreach (var file in files)
                    {
                        // A selected project named Alpha is returned as <>\Alpha.
                        temp.Add("<>\\" + file);
                    }
                    ret.AddRange(temp);
                    // Because ret is a captured local reassigned here, the method's return picks
                    // up these paths only when this callback runs before ShowDialogWindowCenter
                    // returns; Distinct collapses repeated selections.
                    ret = ret.Distinct().ToList();
                }
            })
            );
            return ret;
        }

        /// <summary>
        /// Called by the dialog's loading task; it returns an array in the server's order, empty
        /// when the query fails or finds no projects.
        /// </summary>
        private ISSIListViewItemsSourceModel[] LoadRealPWAFiles(string serverUrl, BitmapImage icon)
        {
            var models = new List<ISSIListViewItemsSourceModel>();
            List<PWAProjectDetails> pwaProjects =  new List<PWAProjectDetails>();
            try
            {
                pwaProjects = _mspHelper.ProjectServer.GetEnterpriseProjectDetails(serverUrl);
            }
            catch (Exception ex)
            {
                // A failed query shows an error, logs the message and stack trace, and yields an
                // empty array rather than throwing into the dialog.
                MessageBox.Show("Unable to query the PWA server for project files.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                _brasatecApp.Logger.Log(ex.Message);
                _brasatecApp.Logger.Log(ex.StackTrace);
                return models.ToArray();
            }

            if (pwaProjects.Count == 0)
                return models.ToArray();

            foreach (var project in pwaProjects)
            {
                var pwaModel = new BRASATECListViewItemsSourceModel()
                {
                    Name = project.Name,
                    Icon = icon,
                    KeyValuePairs = new ObservableCollection<Row>()
                };
                // Rows are added in a fixed order: name, checked-out flag, who checked it out,
                // last modified time.
                pwaModel.KeyValuePairs.Add(new Row { Column = "Project Name", Value = pwaModel.Name });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Checked Out?", Value = project.IsCheckedOut ? "Yes" : "No" });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Checked Out By", Value = project.CheckedOutBy });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Last Modified", Value = project.LastModified.ToString() });
                models.Add(pwaModel);
            }
            return models.ToArray();
        }

        private ISSIListViewItemsSourceModel[] LoadDummyPWAFiles(IAldeTix brasatecApp, BitmapImage icon)
        {
            var models = new List<CyraVik.WPF.Extended.BRASATECListViewNS.Models.ISSIListViewItemsSourceModel>();
            BitmapImage bmi = null;
            System.Windows.Application.Current.Dispatcher.Invoke(() => bmi = GetMSPProjectBitmapImage());
            // x runs from 1 to 50, giving 50 items named Example Server Project 1 through 50, with
            // a 50 ms pause before each, about 2.5 seconds in all.
            for (var x = 1; x < 51; x++)
            {
                System.Threading.Thread.Sleep(50);
                var pwaModel = new BRASATECListViewItemsSourceModel()
                {
                    Name = string.Format("Example Server Project {0}", x),
                    Icon = icon,
                    KeyValuePairs = new ObservableCollection<Row>()
                };
                pwaModel.KeyValuePairs.Add(new Row { Column = "Project Name", Value = pwaModel.Name });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Checked Out?", Value = "No" });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Checked Out By", Value = "" });
                pwaModel.KeyValuePairs.Add(new Row { Column = "Last Modified", Value = DateTime.Now.ToString() });
                models.Add(pwaModel);

            }
            return models.ToArray();
        }

        private BitmapImage GetMSPProjectBitmapImage()
        {
            var img = new BitmapImage();
            img.BeginInit();
            try
            {
                // Takes the subfolder of Application Files with the latest creation time, then the
                // first folder in it whose name contains Images, then the first file whose name
                // contains MSProject2013; any missing step or exception yields null.
                var mostCurrentImgRoot = new DirectoryInfo(Path.Combine(_brasatecApp.InstallDirectory, "Application Files"))
                    .GetDirectories().OrderByDescending(d => d.CreationTimeUtc).FirstOrDefault();
                if (mostCurrentImgRoot == null) return null;
                var imgDir = mostCurrentImgRoot.GetDirectories().FirstOrDefault(x => x.Name.Contains("Images"));
                if (imgDir == null) return null;
                var msProjectImg = imgDir.GetFiles().FirstOrDefault(x => x.Name.Contains("MSProject2013"));
                if (msProjectImg == null) return null;
                // UriSource is set between BeginInit and EndInit so the image loads from the
                // absolute file path once initialization ends.
                img.UriSource = new Uri(msProjectImg.FullName, UriKind.Absolute);
            }
            catch (Exception)
            {
                return null;
            }
            img.EndInit();
            return img;
        }

        private void OnOpenDialogClosed(IDialogResult obj)
        {
        }
    }
}
