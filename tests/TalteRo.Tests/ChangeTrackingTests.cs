using System.Linq;
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking;
using Xunit;

namespace TalteRo.Tests
{
    public class ChangeTrackingTests : AddIn
    {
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
