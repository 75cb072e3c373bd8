/*
 * Checks the schedule sanitizer. For all tasks it blanks the chosen task fields and summary
 * properties while other data stays. Each run blanks only the properties listed for it, including
 * one picked by the name shown to the user.
 */
using System.Collections.Generic;
using System.Linq;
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
            // Text1 and baseline cost are chosen and Name is not, so Name must survive the run.
            sanitizer.SanitizerSettings.FieldsToSanitize = new[] { PjField.pjTaskText1, PjField.pjTaskBaselineCost };
            sanitizer.SanitizerSettings.SummaryPropertiesToSanitize = new List<string> { "Company" };

            var result = sanitizer.SanitizeSchedule();

            Assert.Equal(SanitizationResult.Success, result.Result);
            Assert.Equal("", T("Backend").Text1);
            Assert.Equal("", T("Release").Text1);
            Assert.Equal("", Prj.Company);
            Assert.Equal("Backend", T("Backend").Name);
            // Text1 (named Phase) is the last field deleted from the file; the baseline field is kept.
            Assert.Equal("Phase (Text1)", ((object[])ApplicationClass.State["OrganizerDeleteItem"])[2]);
        }

        [Fact]
        public void SanitizeSchedule_BlanksTheTitleSubjectOrHyperlinkBaseAsChosen()
        {
            Prj.SetBuiltInDocProperty(MSPBuiltInDocProp.Title, "Plan");
            Prj.Subject = "Audit";
            var sanitizer = Resolve<IScheduleSanitizer>();
            sanitizer.SanitizerSettings.SanitizationOption = OperationOption.AllTasks;

            sanitizer.SanitizerSettings.SummaryPropertiesToSanitize = new List<string> { "Title" };
            Assert.Equal(SanitizationResult.Success, sanitizer.SanitizeSchedule().Result);
            // The Title run must leave Subject untouched.
            Assert.Equal(("", "Audit"), (Prj.GetBuiltInDocProperty(MSPBuiltInDocProp.Title), Prj.Subject));

            // Title is restored so the Subject run can show that it leaves Title alone.
            Prj.SetBuiltInDocProperty(MSPBuiltInDocProp.Title, "Plan");
            sanitizer.SanitizerSettings.SummaryPropertiesToSanitize = new List<string> { "Subject" };
            Assert.Equal(SanitizationResult.Success, sanitizer.SanitizeSchedule().Result);
            Assert.Equal(("Plan", ""), (Prj.GetBuiltInDocProperty(MSPBuiltInDocProp.Title), Prj.Subject));

            // Hyperlink base, as it is listed for the user.
            ((Microsoft.Office.Core.DocumentPropertyCollection)Prj.BuiltinDocumentProperties).Add("Hyperlink base", false, Value: @"\\server\plans");
            // The name is taken from the list offered to the user, so the test follows however
            // that list spells it.
            sanitizer.SanitizerSettings.SummaryPropertiesToSanitize = new List<string> { Prj.SummaryPropertyNames().Single(n => n.StartsWith("Hyperlink")) };
            Assert.Equal(SanitizationResult.Success, sanitizer.SanitizeSchedule().Result);
            Assert.Equal("", Prj.GetBuiltInDocProperty(MSPBuiltInDocProp.Hyperlink_base));
        }
    }
}
