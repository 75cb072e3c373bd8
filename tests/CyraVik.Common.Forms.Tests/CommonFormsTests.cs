/*
 * Drives the view model of the data-source import dialog, resolved from the container of a
 * bootstrapper that the class runs once and both tests share. Each test writes a one-sheet
 * workbook to the temp folder, opens the dialog with the columns to map, points it at the file and
 * selects a table describing that sheet. The records and the closing result are polled for with
 * SpinWait rather than checked at once, so the view model may produce them after the setter or
 * command has returned.
 */
using CyraVik.Common.Application;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.Models;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.WPF.Extended;
using Newtonsoft.Json;
using OfficeOpenXml;
using Prism.Events;
using Prism.Ioc;
using Prism.Services.Dialogs;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CyraVik.Common.Forms.Tests
{
    /// <summary>
    /// The common dialogs as the add-ins reach them: through the container the bootstrapper builds.
    /// </summary>
    public class CommonFormsTests
    {
        /// <summary>
        /// A static initializer runs once per process, so Start builds and runs a single
        /// bootstrapper whose container both tests resolve from.
        /// </summary>
        static readonly BRASATECBoostrapper Bootstrapper = Start();

        static BRASATECBoostrapper Start()
        {
            var bootstrapper = new BRASATECBoostrapper();
            bootstrapper.Run();
            return bootstrapper;
        }

        [Fact]
        public void DataSourceImporter_MapsColumnsByHeaderAndSerializesTheRows()
        {
            var file = Path.Combine(Path.GetTempPath(), "cyravik-forms-tests-" + System.Guid.NewGuid().ToString("N") + ".xlsx");
            using (var package = new ExcelPackage())
            {
                var sheet = package.Workbook.Worksheets.Add("Fields");
                sheet.Cells["A1"].Value = "Abbreviation";
                sheet.Cells["B1"].Value = "Name";
                sheet.Cells["A2"].Value = "AB";
                sheet.Cells["B2"].Value = "Alpha";
                package.SaveAs(new FileInfo(file));
            }
            var vm = Bootstrapper.Container.Resolve<DataSourceImporterViewModel>();
            var parameters = new DialogParameters();
            // Name is listed first, the reverse of the sheet's column order, so the row can only
            // come out right if columns are paired by header text and not by position.
            parameters.Add("PropertiesToMap", new List<DataSourceColumn> { new DataSourceColumn { Header = "Name" }, new DataSourceColumn { Header = "Abbreviation" } });
            parameters.Add("FileDialogSettings", new FileDialogSettings());
            vm.OnDialogOpened(parameters);
            vm.DataSourceFilePath = file;

            // The table as the importer reads it from the sheet: header text and column letter.
            var table = new DataTableModel("Fields");
            // Each letter must match where the sheet put that header: A1 holds Abbreviation and B1
            // holds Name.
            table.AddColumnHeader("Abbreviation", "A");
            table.AddColumnHeader("Name", "B");
            vm.SelectedDataTable = table;
            // SpinUntil gives false after 10,000 ms, failing the test instead of hanging; it
            // succeeds once both mapped columns hold one record each, the single data row 2.
            Assert.True(SpinWait.SpinUntil(() => vm.DataSourceColumns.All(c => c.Records.Count == 1), 10000));

            IDialogResult result = null;
            // Subscribed before the command runs, so the result handed to RequestClose is
            // captured.
            vm.RequestClose += r => result = r;
            ((System.Windows.Input.ICommand)vm.ImportDataCommand).Execute(null);
            Assert.True(SpinWait.SpinUntil(() => result != null, 10000));

            // SerializedResult is JSON for a list of rows, each a map from header text to cell
            // text, so Single also checks that exactly one row was imported.
            var rows = JsonConvert.DeserializeObject<List<Dictionary<string, string>>>(result.Parameters.GetValue<string>("SerializedResult"));
            Assert.Equal("Alpha", rows.Single()["Name"]);
            Assert.Equal("AB", rows.Single()["Abbreviation"]);
        }

        [Fact]
        public void DataSourceImporter_MappingTheTableAgain_KeepsOneRecordPerRow()
        {
            var file = Path.Combine(Path.GetTempPath(), "cyravik-forms-tests-" + System.Guid.NewGuid().ToString("N") + ".xlsx");
            using (var package = new ExcelPackage())
            {
                var sheet = package.Workbook.Worksheets.Add("Fields");
                sheet.Cells["A1"].Value = "Name";
                sheet.Cells["A2"].Value = "Alpha";
                package.SaveAs(new FileInfo(file));
            }
            var vm = Bootstrapper.Container.Resolve<DataSourceImporterViewModel>();
            var parameters = new DialogParameters();
            parameters.Add("PropertiesToMap", new List<DataSourceColumn> { new DataSourceColumn { Header = "Name" } });
            parameters.Add("FileDialogSettings", new FileDialogSettings());
            vm.OnDialogOpened(parameters);
            vm.DataSourceFilePath = file;

            // Two distinct table objects with the same name and column are selected in turn, so
            // the same sheet is mapped twice into the same columns.
            foreach (var table in new[] { new DataTableModel("Fields"), new DataTableModel("Fields") })
            {
                table.AddColumnHeader("Name", "A");
                vm.SelectedDataTable = table;
            }
            // Waits on IsBusy and not on a record count, since a count of one would already hold
            // after the first mapping.
            Assert.True(SpinWait.SpinUntil(() => !vm.IsBusy, 10000));

            // Single throws if the second mapping added a record next to the first, so this checks
            // that the records were replaced and not appended.
            Assert.Equal("Alpha", vm.DataSourceColumns.Single().Records.Single().Value);
        }
    }
}
