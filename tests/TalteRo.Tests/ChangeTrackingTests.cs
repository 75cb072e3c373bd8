using System.Linq;
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking;
using Xunit;

namespace TalteRo.Tests
{
    public class ChangeTrackingTests : AddIn
    {
        [Fact]
        public void RecordedFieldChange_IsImportedIntoAnotherCopy()
        {
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            var task = T("Backend");
            Assert.True(ApplicationClass.RaiseProjectBeforeTaskChange(task, PjField.pjTaskText2, "Slipped"));
            task.Text2 = "Slipped";
            recorder.StopTrackingChanges();

            var changed = recorder.CurrentProjectChanges.ChangedTasks.Values.Single().ChangedFieldValues.Values.Single();
            Assert.Equal("Slipped", changed.CurrentValue);

            var copy = Open();
            var importer = Resolve<ISSIChangeImporter>();
            importer.ImportingProject = copy;
            importer.LoadUidDictionary();
            var result = importer.AcceptChangedTaskField(changed);

            Assert.True(result.Success, result.Message);
            Assert.Equal("Slipped", T("Backend", copy).Text2);
            Assert.Equal("", T("Frontend", copy).Text2);
        }

        [Fact]
        public void Recorder_IgnoresAnEditThatKeepsTheValue()
        {
            var recorder = Resolve<ISSIChangeRecorder>();
            recorder.StartTrackingChanges();
            ApplicationClass.RaiseProjectBeforeTaskChange(T("Backend"), PjField.pjTaskName, "Backend");

            Assert.Empty(recorder.CurrentProjectChanges.ChangedTasks);
        }
    }
}
