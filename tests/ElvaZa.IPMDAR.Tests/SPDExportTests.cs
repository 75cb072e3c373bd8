using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities.Modules;
using CyraVik.Common.Modules;
using CyraVik.Common.TextServices;
using ElvaZa.IPMDAR.Modules;
using ElvaZa.IPMDAR.Settings;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Modules;
using Newtonsoft.Json.Linq;
using OfficeOpenXml;
using Prism.Events;
using Prism.Ioc;
using Prism.Unity;
using System;
using System.IO;
using System.Linq;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ElvaZa.IPMDAR.Tests
{
    public class SPDExportTests
    {
        string dir;

        /// <summary>
        /// Wires the add-in's modules the way its bootstrapper does around the MS Project stand-in holding examples/Sample.xml,
        /// lets the test set the profile (and the selection), then generates the dataset and writes its files as the export dialog does.
        /// </summary>
        JArray Export(Action<I_IPMDAR_Settings, Application> setUp, string file)
        {
            var container = new UnityContainerExtension();
            ContainerLocator.SetContainerExtension(() => container);
            container.RegisterInstance<IEventAggregator>(new EventAggregator());
            new BRASATECHelperModule().RegisterTypes(container);
            new BRASATECLicensingModule().RegisterTypes(container);
            new BRASATECUpdatingModule().RegisterTypes(container);
            container.RegisterSingleton<IAldeTix, AldeTix>();
            container.Resolve<IAldeTix>().Initialize(AldeTixName.SSI_Tools_For_MSProject, new DateTime(2024, 7, 3), "4.1.0.0", null);
            Application app = new ApplicationClass();
            app.FileOpen(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.xml"));
            container.RegisterInstance<IMSPApp>(new MSPApp(app));
            new MSPUtilitiesModule().RegisterTypes(container);
            BRASATEC_IPMDAR_Module.RegisterExportServices(container);
            var settings = container.Resolve<I_IPMDAR_Settings>();
            setUp(settings, app);
            dir = Path.Combine(Path.GetTempPath(), "ipmdar-tests", Guid.NewGuid().ToString("N"));
            container.Resolve<ISPDGenerator>().CreateSchedulePerformanceDataSet(app.ActiveProject).ExportToJson(new DirectoryInfo(dir), settings);
            return Read(file);
        }

        JArray Read(string name) => JArray.Parse(File.ReadAllText(Path.Combine(dir, name + ".json")));

        [Fact]
        public void SampleSchedule_ExportsItsDatasetFiles()
        {
            var tasks = Export((s, app) => s.ExportOption = OperationOption.AllTasks, "Tasks");

            Assert.Equal(12, tasks.Count);
            Assert.Equal("SUMMARY", (string)tasks.Single(t => (string)t["Name"] == "Design")["TaskTypeID"]);
            Assert.Equal("MILESTONE", (string)tasks.Single(t => (string)t["Name"] == "Release")["TaskTypeID"]);
            var links = Read("TaskRelationships");
            Assert.Equal(9, links.Count);
            var frontend = links.Single(l => (string)l["SuccessorTaskID"] == "8");
            Assert.Equal("7", (string)frontend["PredecessorTaskID"]);
            Assert.Equal("START_TO_START", (string)frontend["RelationshipTypeID"]);
            Assert.Equal(16.0, (double)frontend["LagDuration"]);
            Assert.Equal(32.0, (double)Read("TaskScheduleData").Single(r => (string)r["TaskID"] == "8")["TotalFloatDuration"]);
            Assert.Equal("2", (string)Read("TaskOutlineStructure").Single(n => (string)n["TaskID"] == "3")["ParentTaskID"]);
            Assert.Equal(6, Read("ResourceAssignments").Count);
            Assert.Equal("IPMDAR_SCHEDULE_PERFORMANCE_DATASET/1.0", File.ReadAllText(Path.Combine(dir, "FileType.txt")));
        }

        // Exporting the selected tasks keeps only the links whose predecessor was exported too.
        [Fact]
        public void SelectedTasks_KeepOnlyLinksAmongThem()
        {
            var links = Export((s, app) => app.SelectRow(7, false, 3, null, null), "TaskRelationships");

            Assert.Equal(3, Read("Tasks").Count);
            Assert.Equal(new[] { "7>8", "7>9", "8>9" }, links.Select(l => $"{l["PredecessorTaskID"]}>{l["SuccessorTaskID"]}").OrderBy(x => x));
        }

        // A lead is a negative lag and is exported as one.
        [Fact]
        public void Lead_IsExportedAsANegativeLag()
        {
            var links = Export((s, app) =>
            {
                s.ExportOption = OperationOption.AllTasks;
                app.ActiveProject.Tasks.UniqueID[8].TaskDependencies.Cast<TaskDependency>().Single(d => d.From.UniqueID == 7).Lag = -480;
            }, "TaskRelationships");

            Assert.Equal(-8.0, (double)links.Single(l => (string)l["SuccessorTaskID"] == "8")["LagDuration"]);
        }

        // Without the calendars file, each calendar's workshifts are still written once, not once per task.
        [Fact]
        public void CalendarWorkshifts_AreWrittenOncePerCalendar()
        {
            var shifts = Export((s, app) => { s.ExportOption = OperationOption.AllTasks; s.CreateCalendarsFile = false; }, "CalendarWorkshifts");

            Assert.Equal(shifts.Count, shifts.Select(w => w.ToString()).Distinct().Count());
        }

        /// <summary>
        /// Makes the sample calendar's one exception recur as the test sets it up, exports, and gives the dates written.
        /// The sample is closed unsaved afterwards, so the next test reads it anew.
        /// </summary>
        string[] ExceptionDates(Action<Microsoft.Office.Interop.MSProject.Exception> setUp)
        {
            Application msp = null;
            var rows = Export((s, app) =>
            {
                s.ExportOption = OperationOption.AllTasks;
                s.CreateCalendarExceptionsFile = true;
                setUp(app.ActiveProject.Calendar.Exceptions[1]);
                msp = app;
            }, "CalendarExceptions");
            msp.FileCloseEx(PjSaveType.pjDoNotSave);
            return rows.Select(r => ((DateTime)r["ExceptionDate"]).ToString("yyyy-MM-dd")).ToArray();
        }

        // A yearly exception on February 29 falls on February 28 in the years between, and the calendar still exports.
        [Fact]
        public void YearlyExceptionOnFebruary29_FallsOnThe28thInOtherYears()
        {
            var dates = ExceptionDates(e =>
            {
                e.Type = PjExceptionType.pjYearlyMonthDay;
                e.Start = new DateTime(2024, 1, 1);
                e.Month = PjMonth.pjFebruary;
                e.MonthDay = 29;
                e.Occurrences = 2;
            });

            Assert.Equal(new[] { "2024-02-29", "2025-02-28" }, dates);
        }

        // June 2024 begins on a Saturday: from Sunday the 2nd, the first Monday is the 3rd, though it lies in the month's second row.
        // Every second month from November 20, when November's first Monday has passed, begins in January of the next year.
        [Theory]
        [InlineData("2024-06-02", 1, "2024-06-03,2024-07-01,2024-08-05")]
        [InlineData("2024-11-20", 2, "2025-01-06,2025-03-03")]
        public void MonthlyFirstMonday_StartsWithTheFirstMondayAfterStart(string start, int period, string expected)
        {
            var want = expected.Split(',');
            var dates = ExceptionDates(e =>
            {
                e.Type = PjExceptionType.pjMonthlyPositional;
                e.Start = DateTime.Parse(start, System.Globalization.CultureInfo.InvariantCulture);
                e.MonthItem = PjExceptionItem.pjItemMonday;
                e.MonthPosition = PjExceptionPosition.pjFirst;
                e.Period = period;
                e.Occurrences = want.Length;
            });

            Assert.Equal(want, dates);
        }

        // The workbook gives each list section a sheet of its own rows.
        [Fact]
        public void ExcelExport_WritesEachSectionsOwnRows()
        {
            var container = new UnityContainerExtension();
            ContainerLocator.SetContainerExtension(() => container);
            new ExcelUtilitiesModule().RegisterTypes(container);
            var spd = new Models.SchedulePerformanceDataset();
            spd.Tasks.Add(new IPMDAR_Task { ID = "1", Name = "Design" });
            dir = Path.Combine(Path.GetTempPath(), "ipmdar-tests", Guid.NewGuid().ToString("N"));
            spd.ExportToExcel(new DirectoryInfo(dir), "SPD");

            using (var package = new ExcelPackage(new FileInfo(Path.Combine(dir, "SPD.xlsx"))))
            {
                Assert.Equal("Design", package.Workbook.Worksheets["Tasks"].Cells["B2"].Value);
            }
        }

        // The subtype comes from the chosen field through the cross reference and its evaluation condition.
        [Fact]
        public void TaskSubtype_IsCrossReferencedFromTheChosenField()
        {
            var tasks = Export((s, app) =>
            {
                s.ExportOption = OperationOption.AllTasks;
                s.TaskFieldData.TaskSubtypeField = PjField.pjTaskText1;
                s.TaskFieldData.TaskSubTypeEvaluationCondition = PositiveStringEvaluationCondition.StartsWith;
                s.TaskSubTypeCrossReferences.ContractualMilestone.Add("Mile");
            }, "Tasks");

            Assert.Equal(new[] { "1", "5", "12" }, tasks.Where(t => (string)t["TaskSubtypeID"] == "CONTRACTUAL_MILESTONE").Select(t => (string)t["ID"]));
            Assert.Equal(3, tasks.Count(t => t["TaskSubtypeID"] != null));
        }
    }
}
