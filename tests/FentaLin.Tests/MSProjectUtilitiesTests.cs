/*
 * Builds one task whose three fields hold values inside, above and below the 0..100 range, then
 * reads each one back through a NetOffice wrapper of the same task. A null task yields 0.
 */
using FentaLin;
using Microsoft.Office.Interop.MSProject;
using Xunit;

namespace FentaLin.Tests
{
    public class MSProjectUtilitiesTests
    {
        // The progress a task shape shows comes from the chosen field, kept within 0..100.
        [Fact]
        public void PercentCompleteIsReadFromTheChosenFieldAndClamped()
        {
            var project = new ProjectClass("Progress.xml");
            var task = project.Tasks.Add("Design");
            task.PercentComplete = 40;
            task.Number3 = 150;
            task.Number4 = -5;
            // The NetOffice lookup on the next line goes through the active project, so the
            // project must be made active first.
            ApplicationClass.Current.ActiveProject = project;
            var t = new NetOffice.MSProjectApi.Application().ActiveProject.Tasks.UniqueID(task.UniqueID);

            Assert.Equal(40, MSProjectUtilities.GetTaskPercentComplete(t, PjPercentCompleteField.PctComplete));
            // 150 is pulled down to 100, and -5 is raised to 0.
            Assert.Equal(100, MSProjectUtilities.GetTaskPercentComplete(t, PjPercentCompleteField.Number3));
            Assert.Equal(0, MSProjectUtilities.GetTaskPercentComplete(t, PjPercentCompleteField.Number4));
            Assert.Equal(0, MSProjectUtilities.GetTaskPercentComplete(null, PjPercentCompleteField.PctComplete));
        }
    }
}
