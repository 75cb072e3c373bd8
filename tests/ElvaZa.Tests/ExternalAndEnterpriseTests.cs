/*
 * Runs the multi-project and enterprise tools on files laid out on disk. Plans writes the master
 * and its two subprojects to a fresh temp folder and points their links there. A temp server
 * folder with a Projects subfolder feeds the enterprise download. Tests that open other files
 * close the per-test copy first and open it again in finally, so Dispose still finds it open.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Input;
using System.Xml.Linq;
using Microsoft.Office.Interop.MSProject;
using MibeTra.ViewModels.Enterprise;
using MSProjectUtilities;
using Prism.Ioc;
using TalteRo;
using Xunit;

namespace ElvaZa.Tests
{
    public partial class ElvaZaTests
    {
        /// <summary>The master of tests/data and its two inserted subprojects (Alpha, and Renumbered whose tasks Alpha links to), saved
        /// in C:\Plans and moved to a folder of their own.</summary>
        static string Plans()
        {
            // The data files name C:\Plans\ in their links. Replacing it with the new folder makes
            // each written file point at its siblings in that folder. The content stays XML under
            // the .mpp extension.
            var d = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "elvaza-plans-" + Guid.NewGuid().ToString("N"))).FullName;
            foreach (var f in new[] { "Master", "Alpha", "Renumbered" })
                File.WriteAllText(Path.Combine(d, f + ".mpp"), File.ReadAllText(Data(f + ".xml")).Replace(@"C:\Plans\", d + Path.DirectorySeparatorChar));
            return d;
        }

        /// <summary>The tools the identifier and the invalid-dependency check run on the master (their windows are WPF).</summary>
        [Fact]
        public void ExternalDependenciesOfTheMasterAreFoundAndTheLinkToAMissingTaskIsInvalid()
        {
            var d = Plans();
            App.FileCloseEx(PjSaveType.pjDoNotSave);
            try
            {
                Assert.True(App.FileOpen(Path.Combine(d, "Master.mpp")));
                var mp = AddIn.Boostrapper.Container.Resolve<IMSPHelper>().MultiProject;
                // Two cross-file links from Renumbered are expected. Integration to Assembly has
                // no issue; Acceptance to Handover is flagged because its task can't be found.
                var found = mp.GetMasterProjectExternalDependencies(App.ActiveProject, true).ToList();
                Assert.Equal("Integration>Assembly NoIssue|Acceptance>Handover TaskCouldNotBeFound", string.Join("|", found.Select(x => $"{x.FromName}>{x.ToName} {x.Issue}")));
                Assert.All(found, x => Assert.Equal(Path.Combine(d, "Renumbered.mpp"), x.FromProjectFilePath));
                // Single requires exactly one invalid reference: Alpha's task of unique id 2
                // lists, as a predecessor, unique id 99, which Renumbered lacks.
                var invalid = mp.GetInvalidExternalTaskReferences(App.ActiveProject, true).Single();
                Assert.Equal(("Renumbered", 99, "Alpha", 2, true), (invalid.Project, invalid.NonExistantUniqueID, invalid.ProjectOfTaskLinkedInto, invalid.BaseUniqueIdOfTaskLinkedInto, invalid.LinkedAsPredecessor));
            }
            finally { App.Quit(PjSaveType.pjDoNotSave); App.FileOpen(copy); Directory.Delete(d, true); }
        }

        [Fact]
        public void SaveEnterpriseProjectsLocallyWritesThePublishedProjectOfTheServer()
        {
            // The server folder gets Projects\East Span.xml, a copy of Renumbered, in which
            // Backend's unique id is 10.
            var server = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "elvaza-pwa-" + Guid.NewGuid().ToString("N"), "Projects")).Parent.FullName;
            File.Copy(Data("Renumbered.xml"), Path.Combine(server, "Projects", "East Span.xml"));
            App.Profiles.ActiveProfile.Server = server;
            try
            {
                // Opening keeps the dialog's view model, so the test can set the list and output
                // folder as a user would.
                var vm = Opening<ServerFileDownloaderViewModel>(() => BehindTheCheck("OnSaveEnterpriseProjectsLocallyClicked"));
                ((ICommand)vm.SaveEnterpriseProjectsLocallyCommand).Execute(null); // before any project is listed: saves nothing
                vm.EnterpriseProjects = new ObservableCollection<string> { @"<>\East Span" };
                vm.OutputFolderPath = server;
                Assert.Contains("Done saving", Answering(() => ((ICommand)vm.SaveEnterpriseProjectsLocallyCommand).Execute(null), DialogResult.OK));
                XNamespace ns = "http://schemas.microsoft.com/project";
                // Reads the written file as project XML in that namespace and picks Backend's task
                // element.
                var saved = XDocument.Load(Path.Combine(server, "East Span.mpp")).Descendants(ns + "Task").First(t => (string)t.Element(ns + "Name") == "Backend");
                Assert.Equal("10", (string)saved.Element(ns + "UID"));
                // The download must leave the per-test copy active, with Backend still at unique
                // id 7.
                Assert.Equal(copy, App.ActiveProject.FullName);
                Assert.Equal(7, T("Backend").UniqueID);
            }
            finally { App.Profiles.ActiveProfile.Server = null; Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.SaveEnterpriseProjectsLocally); Directory.Delete(server, true); }
        }

        [Fact]
        public void ScheduleMarkedForRecordingHoldsTheFlagWhenOpenedAgain()
        {
            // Unlike the first recording test, this one closes and reopens the file, showing the
            // flag is read back from the schedule on disk.
            Answering(() => BehindTheCheck("MarkScheduleForRecording"), DialogResult.Yes);
            App.FileCloseEx(PjSaveType.pjDoNotSave);
            Assert.True(App.FileOpen(copy));
            Assert.True(App.ActiveProject.GetCustomProperty("ChangeRecord_RecordOnOpen", false));
        }
    }
}
