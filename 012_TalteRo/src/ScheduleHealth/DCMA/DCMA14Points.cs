/*
 * Holds the outcome of a set of schedule audits on a Microsoft Project plan and writes it to an
 * Excel workbook. FourteenPointResult gets one result object per audit from ScheduleHealthFactory
 * when it is constructed, and other code fills in the task counters and failed items.
 * ExportToExcel uses reflection to collect the audit properties, writes a Summary sheet, then adds
 * one sheet per audit that has failed items and appends selected Project task fields as extra
 * columns. KnownTypesBinder maps Newtonsoft.Json type names to a supplied list of types by short
 * name.
 */
using Application = Microsoft.Office.Interop.MSProject.Application;
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Serialization;
using OfficeOpenXml;
using OfficeOpenXml.Table;
using Prism.Ioc;
using TalteRo.ScheduleHealth.DCMA.FourteenPoint;
using TalteRo.ScheduleHealth.General;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using CyraVik.WaitIndicator;
using System;
using System.CodeDom;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using MSPApp = MSProjectUtilities.MSPProjectExtensions;

namespace TalteRo.ScheduleHealth.DCMA
{
    /// <summary>
    /// Resolves serialized type names by short name only and ignores the assembly. KnownTypes must
    /// be set before the first bind. SingleOrDefault returns null when no type has the name and
    /// throws when two known types share it.
    /// </summary>
    public class KnownTypesBinder : ISerializationBinder
    {
        public IList<Type> KnownTypes { get; set; }

        public Type BindToType(string assemblyName, string typeName)
        {
            return KnownTypes.SingleOrDefault(t => t.Name == typeName);
        }

        public void BindToName(Type serializedType, out string assemblyName, out string typeName)
        {
            // Writes no assembly name, so the output carries only the short name that BindToType
            // later matches on.
            assemblyName = null;
            typeName = serializedType.Name;
        }
    }






    public class FourteenPointResult
    {
        /// <summary>
        /// These counters are passed straight to the summary sheet, and only code in this assembly
        /// can set them.
        /// </summary>
        public int TotalTasksInspected { get; internal set; }
        public int CompletedTasksInspected { get; internal set; }
        public int IncompleteTasksInspected { get; internal set; }
        public int BaselinedTasksInspected { get; internal set; }

        public IAdvancedScheduleAuditResult MissingLinks { get; private set; }
        public IAdvancedScheduleAuditResult NegativeLag { get; private set; }
        public IAdvancedScheduleAuditResult PositiveLag { get; private set; }
        public IAdvancedScheduleAuditResult StartToFinishDependencies { get; private set; }
        public IAdvancedScheduleAuditResult SSorFFDependencies { get; private set; }
        public IAdvancedScheduleAuditResult FinishToStartDependencies { get; private set; }
        public IAdvancedScheduleAuditResult HardConstraints { get; private set; }
        public IAdvancedScheduleAuditResult HighTotalFloat { get; private set; }
        public IAdvancedScheduleAuditResult NegativeFloat { get; private set; }
        public IAdvancedScheduleAuditResult HighBaselineDuration { get; private set; }
        public IAdvancedScheduleAuditResult InvalidDates { get; private set; }
        public IAdvancedScheduleAuditResult NoWorkOrCost { get; private set; }
        public IAdvancedScheduleAuditResult LateToBaselineFinish { get; private set; }

        public CriticalPathTestResult CriticalPathTest { get; internal set; }
        public CriticalPathLengthIndexAudit CriticalPathLengthIndex { get; internal set; }
        public IAdvancedScheduleAuditResult BaselineExecutionIndex { get; private set; }

        /// <summary>
        /// Extra audits beyond the fixed properties. They appear on the summary and also get their
        /// own failed-item sheets after the fixed audits.
        /// </summary>
        public ObservableCollection<IAdvancedScheduleAuditResult> AdditionalAuditResults { get; internal set; } = new ObservableCollection<IAdvancedScheduleAuditResult>();


        public FourteenPointResult()
        {
            InitializeAudits();
        }

        /// <summary>
        /// Each audit property gets a new result object from the factory. CriticalPathTest uses an
        /// "as" cast, so it becomes null if the result is of another type. CriticalPathLengthIndex
        /// holds the audit object itself, not its Result.
        /// </summary>
        private void InitializeAudits()
        {
            MissingLinks = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.MissingLinks).Result;
            NegativeLag = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.NegativeLag).Result;
            PositiveLag = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.PositiveLag).Result;
            StartToFinishDependencies = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.StartToFinishDependencies).Result;
            SSorFFDependencies = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.SSorFFDependencies).Result;
            FinishToStartDependencies = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.FinishToStartDependencies).Result;
            HardConstraints = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.HardConstraints).Result;
            HighTotalFloat = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.HighTotalFloat).Result;
            NegativeFloat = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.NegativeFloat).Result;
            HighBaselineDuration = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.HighBaselineDuration).Result;
            InvalidDates = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.InvalidDates).Result;
            NoWorkOrCost = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.NoWorkOrCost).Result;
            LateToBaselineFinish = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.LateToBaselineFinish).Result;

            CriticalPathTest = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.CriticalPathTest).Result as CriticalPathTestResult;
            CriticalPathLengthIndex = (CriticalPathLengthIndexAudit)ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.CriticalPathLengthIndex);

            BaselineExecutionIndex = ScheduleHealthFactory.CreateDCMAAudit(DCMAAuditType.BaselineExecutionIndex).Result;
        }

        /// <summary>
        /// Runs the export on a thread-pool thread with the vertical layout and no progress
        /// reporting.
        /// </summary>
        public System.Threading.Tasks.Task<bool> ExportToExcelAsync(FileInfo WorkbookFileInfo, Project prj, PjField[] additionalFields)
        {
            return System.Threading.Tasks.Task.Run<bool>(() => ExportToExcel(WorkbookFileInfo, prj, additionalFields, selectedExportLayout: ExportLayout.Vertical));
        }


        /// <summary>
        /// Returns false after logging the message and stack trace if anything throws, and in that
        /// case the package is not saved. When pk is given, it is advanced once after the summary
        /// and once for every audit, including audits with no failures.
        /// </summary>
        public bool ExportToExcel(FileInfo WorkbookFileInfo, Project prj, PjField[] additionalFields, IProgressKeeper pk = null, ExportLayout selectedExportLayout = ExportLayout.Vertical)
        {
            bool retVal = true;
            using (var pak = new ExcelPackage(WorkbookFileInfo))
            {
                try
                {
                    // Only properties declared exactly as IAdvancedScheduleAuditResult are picked
                    // up. CriticalPathTest and CriticalPathLengthIndex have other types, so they
                    // are passed to the summary separately.
                    var items = new List<IAdvancedScheduleAuditResult>(GetType().GetProperties().Where(i => i.PropertyType == typeof(IAdvancedScheduleAuditResult)).Select(i => i.GetValue(this) as IAdvancedScheduleAuditResult));
                    ExcelWorksheet summaryWs = pak.Workbook.Worksheets.Add("Summary");
                    FourteenPointSummaryExporter.ExportSummary(
                        layout: selectedExportLayout,
                        summaryWs, items, AdditionalAuditResults, CriticalPathTest, CriticalPathLengthIndex, TotalTasksInspected, CompletedTasksInspected, IncompleteTasksInspected, BaselinedTasksInspected);

                    if (pk != null) pk.IncrementProgressValue();

                    // Puts Summary first even when the workbook file already contained sheets.
                    pak.Workbook.Worksheets.MoveToStart("Summary");

                    ISSIExcelHelper excelHelper = ContainerLocator.Container.Resolve<ISSIExcelHelper>();

                    // The additional results are appended only after the summary call, so they get
                    // detail sheets without being counted twice among the summary's main items.
                    items.AddRange(AdditionalAuditResults);
                    foreach (var item in items)
                    {
                        // Audits with no failed items produce no sheet.
                        if (item.FailedItems.Any())
                        {
                            var ws = excelHelper.AddExcelSheetFromList(item.FailedItems, pak.Workbook, item.Audit.Name);
                            AddAdditionalFieldsToExcelTables(ws, prj, item.FailedItems, additionalFields);
                            ws.Cells[1, 1].Style.Font.UnderLine = true;
                            ws.Cells[1, 1].Style.Font.Color.SetColor(Color.Blue);
                            // Turns the header cell A1 into a link back to Summary!A1 and keeps
                            // its existing text.
                            ws.Cells[1, 1].Hyperlink = new ExcelHyperLink("'Summary'!A1", ws.Cells[1, 1].Text);

                            // Removes the table the helper created but leaves the cell values in
                            // place; the header row is then styled by hand.
                            ws.Tables.Delete(0, false);
                            // The used range is measured after the extra field columns are added,
                            // so the bolding and auto-fit cover those columns too.
                            var modifiedHeaderRange = ws.Cells[1, 1, 1, ws.Dimension.End.Column];
                            modifiedHeaderRange.Style.Font.Bold = true;
                            modifiedHeaderRange.AutoFitColumns();
                        }
                        if (pk != null) pk.IncrementProgressValue();

                    }

                    pak.Save();
                }
                catch (Exception ex)
                {
                    var logger = ContainerLocator.Container.Resolve<ISSILogger>();
                    logger.Log(ex.Message);
                    logger.Log(ex.StackTrace);
                    retVal = false;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Writes the chosen task fields to the right of the existing data in a single range
        /// assignment. The data rows line up with the failed items only if the sheet lists them in
        /// list order under one header row.
        /// </summary>
        private void AddAdditionalFieldsToExcelTables(ExcelWorksheet ws, Project prj, IList<FailedItemModel> failedItems, PjField[] additionalFields)
        {
            if (additionalFields == null) return;

            // Find where to start inserting the additional fields
            int firstAvailableColumn = (ws.Dimension?.Columns ?? 0) + 1;
            // For example, 3 failed items fill rows 1 to 4, with row 1 holding the field headers.
            int totalRows = failedItems.Count + 1; // +1 for header
            int totalAddedColumns = additionalFields.Length;

            // Get the Project application to resolve field names
            Application theApp = MSPApp.GetApplication(prj);

            // Create a 2D array to hold all the field data
            object[,] fieldData = new object[totalRows, totalAddedColumns];

            // First, add headers for each additional field
            for (int x = 0; x < totalAddedColumns; x++)
            {
                // Headers use the field's full name, which is resolved through the Project
                // application.
                MSProjectUtilities.Fields.IMSPField mspField = MSProjectUtilities.Fields.MSPField.FromFieldConstant(additionalFields[x],theApp);
                fieldData[0, x] = mspField.FullName;
            }

            // First retrieve the failed tasks efficiently using a dictionary
            Dictionary<int, Task> failedTasks = new Dictionary<int, Task>(failedItems.Count);
            foreach (FailedItemModel failedItem in failedItems)
            {
                try
                {
                    Task tsk = prj.Tasks.UniqueID[failedItem.UniqueID];
                    // If two failed items share a UniqueID, they map to the same dictionary entry.
                    if (tsk != null) failedTasks[failedItem.UniqueID] = tsk;
                }
                catch {
                }

            }


            // Populate with the data for each row and field
            for (int r = 0; r < failedItems.Count; r++)
            {
                FailedItemModel item = failedItems[r];
                int uid = item.UniqueID;

                // Get the task from our pre-loaded dictionary
                Task tsk = null;
                if (failedTasks.TryGetValue(uid, out tsk) && tsk != null)
                { // Add each field value for this task
                    for (int c = 0; c < totalAddedColumns; c++)
                    {
                        // Row r + 1 is used because row 0 of the array holds the headers.
                        fieldData[r + 1, c] = tsk.GetField(additionalFields[c]);
                    }
                }

            }




            // For example, a sheet with 5 used columns, 2 additional fields and 3 failed items
            // gets the array written to F1:G4.
            var totalRange = ws.Cells[1, firstAvailableColumn, totalRows, firstAvailableColumn + totalAddedColumns - 1];
            totalRange.Value = fieldData;


        }
    }
}
