using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using TalteRo.Sanitization;
using Xunit;

namespace TalteRo.Tests
{
    public class SanitizationTests : AddIn
    {
        [Fact]
        public void SanitizeSchedule_BlanksTheChosenFieldsAndSummaryProperties()
        {
            Prj.Company = "Acme";
            var sanitizer = Resolve<IScheduleSanitizer>();
            sanitizer.SanitizerSettings.SanitizationOption = OperationOption.AllTasks;
            sanitizer.SanitizerSettings.FieldsToSanitize = new[] { PjField.pjTaskText1 };
            sanitizer.SanitizerSettings.SummaryPropertiesToSanitize = new List<string> { "Company" };

            var result = sanitizer.SanitizeSchedule();

            Assert.Equal(SanitizationResult.Success, result.Result);
            Assert.Equal("", T("Backend").Text1);
            Assert.Equal("", T("Release").Text1);
            Assert.Equal("", Prj.Company);
            Assert.Equal("Backend", T("Backend").Name);
        }
    }
}
