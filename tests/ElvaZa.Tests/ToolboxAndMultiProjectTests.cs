/*
 * Runs the dialog-based tools as a user would. Opening registers one view model in the container,
 * so the dialog a click opens gets the very object the test then drives. Typing fills and confirms
 * an input box when it appears. Tools marked open in VSTOToolsOpen are removed from it in finally
 * so later tests can open them again. Link results are checked through the tasks' Predecessors and
 * Successors text.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Input;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.ViewModels;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.MSProject;
using MibeTra.ViewModels.BRASATECToolbox;
using MibeTra.ViewModels.MultiProject;
using MSProjectUtilities;
using Prism.Events;
using Prism.Ioc;
using TalteRo;
using TalteRo.Toolbox;
using Xunit;

namespace ElvaZa.Tests
{
    public partial class ElvaZaTests
    {
        /// <summary>Runs the click with the dialog view model it opens kept, as the window a user then works in.</summary>
        static T Opening<T>(Action click, Action<T> onOpened = null)
        {
            // Cast to the writable container interface so an instance can be registered.
            var c = (IContainerExtension)AddIn.Boostrapper.Container;
            var vm = c.Resolve<T>();
            var ev = c.Resolve<IEventAggregator>().GetEvent<SelectAllTextEvent>();
            // onOpened runs when SelectAllTextEvent fires during the click, while the dialog is
            // still up.
            Action opened = () => onOpened?.Invoke(vm);
            // While registered, every resolve of T during the click returns this same vm.
            c.RegisterInstance(vm);
            ev.Subscribe(opened);
            try { click(); }
            finally { ev.Unsubscribe(opened); c.Register(typeof(T), typeof(T)); }
            return vm;
        }

        /// <summary>Runs the click while its input box is answered with the text, typed and confirmed as by a user.</summary>
        static void Typing(string text, Action click) => Opening<InputBoxViewModel>(click, box => { box.UserInput = text; ((ICommand)box.OKCommand).Execute(null); });

        [Fact]
        public void AddCommonSuffixAppendsTheTypedTextToTheSelectedCells()
        {
            Select("Backend", "Frontend");
            // The typed text starts with a space. Backend and Frontend gain it, while Integration
            // at ID 9, not selected, keeps its name.
            Typing(" v2", () => BehindTheCheck("RunToolboxFunction", ToolboxFunction.AddCommonSuffix));
            Assert.Equal("Backend v2", T("Backend v2").Name);
            Assert.Equal("Frontend v2", App.ActiveProject.Tasks[8].Name);
            Assert.Equal("Integration", App.ActiveProject.Tasks[9].Name);
        }

        [Fact]
        public void GotoUniqueIDSelectsTheTaskOfThatUniqueID()
        {
            // Kickoff at row 1 moves every ID down one row, so ID and unique id differ and the
            // tool must go by unique id 7.
            App.ActiveProject.Tasks.Add("Kickoff", 1);
            Select("Project Start");
            Typing("7", () => BehindTheCheck("RunToolboxFunction", ToolboxFunction.GotoUniqueID));
            Assert.Equal("Backend", App.ActiveSelection.Tasks[1].Name);
        }

        [Fact]
        public void RemoveRedundantLogicFromSelectedTasksLeavesOtherTasksLinks()
        {
            // Design Review gets an extra link from Requirements, and System Test one from
            // Backend. Only Design Review is selected, so only its extra link goes, leaving 4FS+1
            // day, while System Test keeps both 9 and 7.
            T("Design Review").LinkPredecessors(T("Requirements"));
            T("System Test").LinkPredecessors(T("Backend"));
            Select("Design Review");
            Answering(() => BehindTheCheck("RunToolboxFunction", ToolboxFunction.RemoveRedundantLogicFromSelectedTasks), DialogResult.Yes, DialogResult.No);
            Assert.Equal("4FS+1 day", T("Design Review").Predecessors);
            Assert.Equal("9,7", T("System Test").Predecessors);
        }

        [Fact]
        public void AddCommonPredecessorAndSuccessorLinkTheEnteredTaskToTheSelectedOnes()
        {
            Select("Backend", "Frontend");
            try
            {
                // One pass per direction: ID 3 as the common predecessor, then ID 12 as the common
                // successor. The tool's open mark is removed after each pass, as when the dialog
                // closes.
                foreach (var (dir, id) in new[] { (MSPDependencyDirection.Predecessor, "3"), (MSPDependencyDirection.Successor, "12") })
                {
                    var vm = Opening<AddCommonDependencyViewModel>(() => BehindTheCheck("OnAddCommonDependencyButtonClicked", dir));
                    vm.DependencyIDs = id;
                    Answering(() => ((ICommand)vm.AddCommonDependencyCommand).Execute(null), DialogResult.OK);
                    Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.AddCommonDependency);
                }
            }
            finally { Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.AddCommonDependency); }
            Assert.All(new[] { "Backend", "Frontend" }, n => { Assert.EndsWith(",3", T(n).Predecessors); Assert.EndsWith(",12", T(n).Successors); });
            // Requirements, ID 3, now lists Backend and Frontend (7, 8) after its own successor 4.
            Assert.Equal("4,7,8", T("Requirements").Successors);
        }

        [Fact]
        public void SaveMasterProjectToNewLocationSavesTheSubprojectsAndPointsTheMasterAtTheirCopies()
        {
            // A copy of the schedule becomes Test's subproject. The preset folder name is what the
            // folder dialog returns, so the tool saves to that folder.
            var sub = Path.Combine(Path.GetTempPath(), "elvaza-sub-" + Guid.NewGuid().ToString("N") + ".mpp");
            var to = Path.Combine(Path.GetTempPath(), "elvaza-to-" + Guid.NewGuid().ToString("N"));
            File.Copy(copy, sub);
            T("Test").Subproject = sub;
            Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog.PresetFileName = to;
            try
            {
                Assert.Contains("successfully saved", Answering(() => BehindTheCheck("OnSaveMasterProjectToNewLocationButtonClicked"), DialogResult.OK));
                var savedSub = Path.Combine(to, Path.GetFileName(sub));
                Assert.True(File.Exists(savedSub));
                Assert.Equal(savedSub, T("Test").Subproject);
                // The master is the folder's other file, and its text must contain the
                // subproject's new path.
                Assert.Contains(savedSub, File.ReadAllText(Directory.GetFiles(to).Single(f => f != savedSub)));
            }
            finally { File.Delete(sub); if (Directory.Exists(to)) Directory.Delete(to, true); }
        }

        [Fact]
        public void LinkHandoffsLinksTheGiverBeforeTheReceiverOfTheSameCode()
        {
            // Backend's finish, kept for comparison with the date the linker copies into its date
            // field.
            var finish = T("Backend").Finish;
            try
            {
                var vm = Opening<MasterProjectLinkerViewModel>(() => BehindTheCheck("OpenSSIDialogView", BRASATEC_VSTO_Tool.MasterProjectLinker, 0d, true, null, null));
                var s = vm.Linker.BaseOptions;
                // Backend becomes the giver and Release the receiver of code H1.
                foreach (var (n, flag) in new[] { ("Backend", s.GiverFlagField), ("Release", s.ReceiverFlagField) })
                {
                    T(n).SetField(s.HandoffCodeField, "H1");
                    T(n).SetField(flag, "Yes");
                }
                vm.Linker.LinkOptions.CopyHandoffDates = true;
                Answering(() => ((ICommand)vm.LinkHandoffsCommand).Execute(null));
                Assert.Equal(finish, DateTime.Parse(T("Backend").GetField(vm.Linker.LinkOptions.DateCopyField)));
            }
            finally { Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.MasterProjectLinker); }
            // Release gains Backend (ID 7) as a predecessor; System Test, not flagged, keeps only
            // 9.
            Assert.EndsWith(",7", T("Release").Predecessors);
            Assert.Equal("9", T("System Test").Predecessors);
        }

        [Fact]
        public void MasterProjectLinker_AnEmptiedFieldSelectionKeepsTheStoredField()
        {
            try
            {
                var vm = Opening<MasterProjectLinkerViewModel>(() => BehindTheCheck("OpenSSIDialogView", BRASATEC_VSTO_Tool.MasterProjectLinker, 0d, true, null, null));
                var stored = vm.Linker.BaseOptions.HandoffCodeField;
                // Clearing the field choice must leave the stored field as it was.
                vm.SelectedHandoffCodeTextField = null;
                Assert.Equal(stored, vm.Linker.BaseOptions.HandoffCodeField);
            }
            finally { Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.MasterProjectLinker); }
        }

        [Fact]
        public void SyncRemoteProjectsGetsTheRemoteGiversFinishIntoTheReceiver()
        {
            var remote = Path.Combine(Path.GetTempPath(), "elvaza-remote-" + Guid.NewGuid().ToString("N") + ".mpp");
            var s = AddIn.Boostrapper.Container.Resolve<TalteRo.MultiProject.IMultiProjectHandoffSettings>();
            try
            {
                Opening<SyncRemoteProjectsViewModel>(() => BehindTheCheck("OpenSSIDialogView", BRASATEC_VSTO_Tool.SubprojectSyncer, 0d, true, null, null));
                // Backend is made a giver and saved as a separate remote file. After the copy is
                // reopened, Release becomes the receiver of the same code. Getting data must write
                // the remote giver's finish into the receiver's date field.
                T("Backend").SetField(s.HandoffCodeField, "H1");
                T("Backend").SetField(s.GiverFlagField, "Yes");
                // SaveAs makes the remote file the active project, so it is closed and the copy
                // opened again before the receiver is set.
                App.ActiveProject.SaveAs(remote);
                App.FileCloseEx(PjSaveType.pjDoNotSave);
                Assert.True(App.FileOpen(copy));
                T("Release").SetField(s.HandoffCodeField, "H1");
                T("Release").SetField(s.ReceiverFlagField, "Yes");
                var list = AddIn.Boostrapper.Container.Resolve<SyncRemoteProjectsSubprojectListViewModel>();
                var get = list.Syncer.HandoffOptions.GettingOptions;
                get.GetDatesGiversToReceivers = true;
                list.ProjectFilePaths.Add(remote);
                Answering(() => ((ICommand)list.GetDataCommand).Execute(null));
                Assert.Equal(T("Backend").Finish, DateTime.Parse(T("Release").GetField(get.GiverToReceiverDateField)));
            }
            finally { Globals.ThisAddIn.ElvaZa.VSTOToolsOpen.Remove(BRASATEC_VSTO_Tool.SubprojectSyncer); File.Delete(remote); }
        }

        [Fact]
        public void CutIsRefusedWhileRecordingChanges()
        {
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder ??= AddIn.Boostrapper.Container.Resolve<TalteRo.ChangeTracking.ISSIChangeRecorder>();
            bool cancel = false;
            recorder.StartTrackingChanges();
            // While recording, the cut intercept shows its refusal and sets cancel to true.
            try { Assert.Contains("cut operation is not available", Answering(() => Ribbon.OnCutIntercept(new HostRibbonControl("Cut"), ref cancel), DialogResult.OK)); }
            finally { recorder.StopTrackingChanges(); }
            Assert.True(cancel);
            // cancel is still true from the first call, so false here shows the intercept clears
            // it once recording has stopped.
            Ribbon.OnCutIntercept(new HostRibbonControl("Cut"), ref cancel);
            Assert.False(cancel);
        }
    }
}
