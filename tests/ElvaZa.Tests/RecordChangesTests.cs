/*
 * Records an edit on Renumbered and stops recording through the ribbon handler. Starting the
 * recorder, raising the before-change event and then setting the field follows the path of a
 * user's edit. Answering Yes to the stop prompt writes a .tcs log named after the schedule copy.
 */
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Office.Interop.MSProject;
using Prism.Ioc;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Recording;
using Xunit;

namespace ElvaZa.Tests
{
    public partial class ElvaZaTests
    {
        [Fact]
        public void StoppingARecordingWithYesWritesTheChangeLogIntoTheTrackedChangesFolder()
        {
            OpenInstead("Renumbered.xml");
            // ??= reuses a recorder already on the add-in; otherwise it resolves one and stores it
            // there.
            var recorder = Globals.ThisAddIn.ElvaZa.ChangeRecorder ??= AddIn.Boostrapper.Container.Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            Assert.True(ApplicationClass.RaiseProjectBeforeTaskChange(T("Backend"), PjField.pjTaskText2, "Slipped"));
            T("Backend").Text2 = "Slipped";
            // The log is written, then the folder is opened in the shell, which this machine has none for.
            var shown = Answering(() => { try { BehindTheCheck("OnRecordChangesButtonClicked"); } catch (Win32Exception) { } }, DialogResult.Yes);

            Assert.Contains("download the current change log", shown);
            Assert.False(recorder.CurrentlyRecordingChanges);
            // Single requires exactly one log for this copy's name. Deleting it afterwards keeps
            // test logs out of the folder.
            var log = BRASATECChangeRecorder2.GetTCSFileOutputDirectory(AddIn.BRASATECApp).GetFiles(Path.GetFileNameWithoutExtension(copy) + "*.tcs").Single();
            Assert.Contains("Slipped", File.ReadAllText(log.FullName));
            log.Delete();
        }
    }
}
