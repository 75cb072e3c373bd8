using System.IO;
using System.Windows.Forms;
using System.Windows.Input;
using Microsoft.Office.Interop.MSProject;
using MibeTra.ViewModels.MultiProject;
using Prism.Ioc;
using TalteRo;
using TalteRo.MultiProject;
using Xunit;

namespace ElvaZa.Tests
{
    public partial class ElvaZaTests
    {
        /// <summary>The converter on the master of tests/data: while Alpha links to a task that Renumbered no longer has, it stops, as its
        /// message says, also when the user declines the log; with that link gone, the link from Renumbered's Integration to Alpha's
        /// Assembly becomes a handoff of Renumbered's code, its giver and receiver flagged.</summary>
        [Fact]
        public void ExternalDependencyConverterCodesTheCrossFileLinkAsAHandoff()
        {
            var d = Plans();
            App.FileCloseEx(PjSaveType.pjDoNotSave);
            try
            {
                Assert.True(App.FileOpen(Path.Combine(d, "Master.mpp")));
                Answering(() => BehindTheCheck("RefreshSubprojectList"), DialogResult.OK); // what a click does first on a master: expands and reads the subprojects
                var vm = Opening<ExternalDependencyConverterViewModel>(() => BehindTheCheck("OnExternalDependencyConverterButtonClicked"));
                foreach (var row in vm.SubprojectAbbreviations) row.SubprojectAbbreviation = row.SubprojectName.Substring(0, 3).ToUpperInvariant();
                var s = AddIn.Boostrapper.Container.Resolve<IMultiProjectHandoffSettings>();
                Task giver = App.Projects["Renumbered.mpp"].Tasks.UniqueID[12], receiver = App.Projects["Alpha.mpp"].Tasks.UniqueID[1];
                Assert.DoesNotContain("have been converted", Answering(() => ((ICommand)vm.RunCommand).Execute(null), DialogResult.Yes, DialogResult.No));
                Assert.Equal("", giver.GetField(s.HandoffCodeField));
                App.Projects["Alpha.mpp"].Tasks.UniqueID[2].UniqueIDPredecessors = "";
                Assert.Contains("have been converted", Answering(() => ((ICommand)vm.RunCommand).Execute(null), DialogResult.Yes, DialogResult.No));
                Assert.Equal(("Integration", "REN-001", "Yes"), (giver.Name, giver.GetField(s.HandoffCodeField), giver.GetField(s.GiverFlagField)));
                Assert.Equal(("Assembly", "REN-001", "Yes"), (receiver.Name, receiver.GetField(s.HandoffCodeField), receiver.GetField(s.ReceiverFlagField)));
            }
            finally { Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.ExternalDependencyConverter); App.Quit(PjSaveType.pjDoNotSave); App.FileOpen(copy); Directory.Delete(d, true); }
        }
    }
}
