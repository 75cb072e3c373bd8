/*
 * Drives the Excel add-in's find, filter and macro jobs against shared state in static fields: one
 * Excel application, one started add-in and one opened copy of the sample schedule. Static
 * initialisers run in declaration order, so Excel already exists when StartAddIn hands it out
 * through Host. The add-in has also built and saved its macro workbook before any test body runs.
 * Each test adds a fresh data workbook through TaskSheet, and the find and filter tests build a
 * new MSPFinder over the Name field. Because every test shares this state, test parallelisation is
 * turned off for the assembly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using JalviLio.FindAndFilter;
using JalviLio.ResourceLoading;
using JalviLio.Settings;
using JalviLio.StatusTurnaround;
using JalviLio.Utilities;
using Microsoft.Office.Interop.Excel;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Xunit;
using MSP = Microsoft.Office.Interop.MSProject;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace JalviLio.Tests
{
    /// <summary>
    /// The Excel add-in started as its host starts it (ThisAddIn.Start on the Excel stand-in), its macro xlam in the
    /// install folder, and examples/Sample.xml open in the MS Project stand-in. The jobs are run from just behind the
    /// ribbon's licence check.
    /// </summary>
    public partial class JalviLioTests
    {
        static readonly ApplicationClass Excel = new ApplicationClass();
        static readonly ThisAddIn AddIn = StartAddIn();
        static readonly MSP.Application Project = OpenSample();

        class Host : IServiceProvider
        {
            /// <summary>
            /// The add-in asks its host for the Excel Application, and every other service request
            /// gets null.
            /// </summary>
            public object GetService(Type serviceType) => serviceType == typeof(Application) ? Excel : null;
        }

        static ThisAddIn StartAddIn()
        {
            var addIn = new ThisAddIn(new Microsoft.Office.Tools.Factory(), new Host());
            addIn.Start();
            // The macro workbook holds the status template sheet, made here by the add-in's own template builder.
            var xlam = Path.Combine(addIn.BRASATECApp.InstallDirectory, BRASATECExcelVBA.XLAM_FILE_NAME);
            // CreateDirectory makes the install folder if it is missing and does nothing if it
            // exists, so SaveAs has a folder to write into.
            Directory.CreateDirectory(Path.GetDirectoryName(xlam));
            StatusTurnaroundUtilities.CreateStatusSheetTemplate();
            // The template builder leaves its workbook active, so this saves that workbook as the
            // xlam. Closing it afterwards means each job has to open the xlam itself.
            Excel.ActiveWorkbook.SaveAs(xlam);
            Excel.ActiveWorkbook.Close();
            return addIn;
        }

        /// <summary>
        /// CallerFilePath fills in this source file's compile-time path. The sample is therefore
        /// found two folders up, under examples, whatever the working directory is.
        /// </summary>
        static MSP.Application OpenSample([CallerFilePath] string path = null)
        {
            MSP.Application prj = new MSP.ApplicationClass();
            // A GUID-named copy in the temp folder keeps the tests' edits out of the sample
            // itself.
            var copy = Path.Combine(Path.GetTempPath(), "jalvilio-" + Guid.NewGuid().ToString("N") + ".xml");
            File.Copy(Path.Combine(Path.GetDirectoryName(path), "..", "..", "examples", "Sample.xml"), copy);
            Assert.True(prj.FileOpen(copy));
            return prj;
        }

        /// <summary>A sheet with the Name header in row 1 and B1 as a header no setting knows.</summary>
        static Worksheet TaskSheet()
        {
            Assert.NotNull(AddIn);
            Worksheet ws = Excel.Workbooks.Add().Worksheets[1];
            ws.Cells[1, 1].Value = "Task Name";
            ws.Cells[1, 2].Value = "Remarks";
            ws.Cells[2, 1].Value = "Design";
            ws.Cells[3, 1].Value = "Backend";
            ws.Cells[4, 1].Value = "Payroll";
            ws.Cells[6, 1].Value = "Test";
            ws.Cells[5, 2].Value = "Backend";
            return ws;
        }

        static MSPFinder Finder()
        {
            // The finder gets one lookup setting, for the Name field, whose header possibilities
            // are the ones saved under the active project's name.
            var name = new FinderAndFilterSettings(Project.ActiveProject.Name);
            var settings = new List<LookupSetting>
            {
                new LookupSetting { ProjectName = name.ProjectName, Field = MSPField.FromFieldName("Name", Project), HeaderPossibilities = name.GetSavedFieldPossibilities("Name") },
            };
            return new MSPFinder(settings, new MSPApp(Project));
        }

        [Fact]
        public void FindInProject_SelectsTheTaskNamedInTheActiveCell()
        {
            var ws = TaskSheet();
            ws.Cells[3, 1].Select();
            Assert.Equal(FindFilterResult.Success, Finder().FindCurrentSelectionInProject());
            Assert.Equal("Backend", Project.ActiveSelection.Tasks.Cast<MSP.Task>().Single().Name);
        }

        [Theory]
        [InlineData(4, 1, FindFilterResult.SelectionNotFoundError)]
        [InlineData(5, 1, FindFilterResult.NullSelectionError)]
        [InlineData(5, 2, FindFilterResult.FieldNotFoundError)]
        public void FindInProject_ReportsWhyNothingWasFound(int row, int column, FindFilterResult expected)
        {
            TaskSheet().Cells[row, column].Select();
            Assert.Equal(expected, Finder().FindCurrentSelectionInProject());
        }

        [Fact]
        public void FilterProject_ShowsOnlyTheTasksNamedInTheSelectedCells()
        {
            TaskSheet().Range["A2:A4"].Select();
            // Payroll in A4 matches nothing, yet the filter still succeeds with the two names that
            // do match.
            Assert.Equal(FindFilterResult.Success, Finder().FilterForCurrentSelectionInProject());
            // The expected Unique IDs are taken in the project's task order, and the filter text
            // must follow that order.
            var uids = Project.ActiveProject.Tasks.Cast<MSP.Task>().Where(t => t.Name == "Design" || t.Name == "Backend").Select(t => t.UniqueID.ToString());
            // Exactly one AutoFilter entry must be recorded, and its third argument must hold the
            // Unique IDs joined by tabs.
            var filter = (object[])MSP.ApplicationClass.State.Single(k => k.Key.StartsWith("AutoFilter:")).Value;
            Assert.Equal(string.Join("\t", uids), filter[2]);
        }

        [Theory]
        [InlineData("A4:A4", FindFilterResult.SelectionNotFoundError)]
        [InlineData("A5:A5", FindFilterResult.NullSelectionError)]
        [InlineData("B5:B5", FindFilterResult.FieldNotFoundError)]
        public void FilterProject_ReportsAnEmptySelectionOrUnknownHeader(string address, FindFilterResult expected)
        {
            TaskSheet().Range[address].Select();
            Assert.Equal(expected, Finder().FilterForCurrentSelectionInProject());
        }

        [Fact]
        public void GetProjectData_RunsTheLookupMacroOutOfTheXlam()
        {
            TaskSheet();
            // Only the macro name is checked: the call must go to ProjectDataLookup inside the
            // xlam.
            Assert.Equal(MacroResult.Success, AddIn.VBAMacros.GetDataFromProject());
            Assert.Equal(BRASATECExcelVBA.XLAM_FILE_NAME + "!ProjectDataLookup", Excel.RanMacros.Last());
        }

        [Fact]
        public void StatusTurnaround_CopiesTheXlamTemplateIntoANewWorkbookOnce()
        {
            var data = TaskSheet();
            Assert.Equal(MacroResult.Success, AddIn.VBAMacros.OpenStatusWorkbookTool());
            var status = Excel.ActiveWorkbook;
            // A first-sheet name that differs from the data sheet's shows that the active workbook
            // is the new status workbook.
            Assert.NotEqual(data.Name, ((Worksheet)status.Sheets[1]).Name);
            Assert.Equal(1, status.Sheets.Count);
            Assert.Equal("Updated Start", status.Sheets["Template"].Cells[2, 6].Value);
            // The job must leave Excel calculating automatically when it finishes.
            Assert.Equal(XlCalculation.xlCalculationAutomatic, Excel.Calculation);
            Assert.Equal(BRASATECExcelVBA.XLAM_FILE_NAME + "!ShowStatusWorkbookTool", Excel.RanMacros.Last());

            // A second run must reuse the status workbook instead of adding another one.
            int books = Excel.Workbooks.Count;
            AddIn.VBAMacros.OpenStatusWorkbookTool();
            Assert.Equal(books, Excel.Workbooks.Count);
        }

        [Fact]
        public void ResourceLoading_BuildsTheTemplateWorkbookOnce()
        {
            TaskSheet();
            Assert.Equal(MacroResult.Success, AddIn.VBAMacros.OpenResourceLoadingWorkbookTool());
            Worksheet s = Excel.ActiveWorkbook.Sheets["Template"];
            Assert.Equal("MSP Res ID>>", s.Cells[1, 8].Value);
            Assert.Equal("Unique ID", s.Cells[5, 1].Value);
            Assert.True(ResourceLoadingUtilities.ResourceLoadingDocumentIsOpen(Excel.ActiveWorkbook));
            Assert.Equal(BRASATECExcelVBA.XLAM_FILE_NAME + "!ShowResourceLoadingWorkbookTool", Excel.RanMacros.Last());

            // As with the status tool, running it again must add no workbook.
            int books = Excel.Workbooks.Count;
            AddIn.VBAMacros.OpenResourceLoadingWorkbookTool();
            Assert.Equal(books, Excel.Workbooks.Count);
        }
    }
}
