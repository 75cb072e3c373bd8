/*
 * Gathers the schedule dataset sections, which are three single objects plus one list per record
 * type, and writes them out either as a folder of JSON files or as one Excel workbook. The
 * constructor creates an empty list for every list section but leaves DatasetMetadata,
 * SourceSoftwareMetadata and ProjectScheduleData null for callers to fill. ExportToJson builds one
 * shared serializer setup, passes each section enabled in the settings to CreateJsonFile, and then
 * writes a FileType.txt marker. ExportToExcel puts the single objects on name/value sheets and
 * each non-empty list on its own sheet through the resolved Excel helper.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using OfficeOpenXml;
using Prism.Ioc;
using CyraVik.Common.EPPlusExcelUtilities;
using ElvaZa.IPMDAR.Settings;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;

namespace ElvaZa.IPMDAR.Models
{    
    public class SchedulePerformanceDataset
    {

        #region Metadata Sections
        public IPMDAR_DatasetMetadataModel DatasetMetadata { get; set; }
        public IPMDAR_SourceSoftwareMetadata SourceSoftwareMetadata { get; set; }
        #endregion

        #region Project and Custom Fields Sections
        public IPMDAR_ProjectScheduleData ProjectScheduleData { get; set; }
        public List<IPMDAR_CustomFieldDefinition> ProjectCustomFieldDefinitions { get; set; }
        public List<IPMDAR_ProjectCustomFieldValue> ProjectCustomFieldValues { get; set; }
        #endregion

        #region Calendar Sections
        public List<IPMDAR_Calendar> Calendars { get; set; }
        public List<IPMDAR_CalendarWorkshift> CalendarWorkshifts { get; set; }
        public List<IPMDAR_CalendarException> CalendarExceptions { get; set; }
        #endregion

        #region Task Sections
        public List<IPMDAR_Task> Tasks { get; set; }
        public List<IPMDAR_TaskScheduleDataRecord> TaskScheduleData { get; set; }
        public List<IPMDAR_CustomFieldDefinition> TaskCustomFieldDefinitions { get; set; }
        public List<IPMDAR_TaskCustomFieldValue> TaskCustomFieldValues { get; set; }
        public List<IPMDAR_TaskConstraint> TaskConstraints { get; set; }
        public List<IPMDAR_TaskRelationship> TaskRelationships { get; set; }
        public List<IPMDAR_TaskOutlineNode> TaskOutlineStructure { get; set; }
        #endregion

        #region Resource Sections
        public List<IPMDAR_Resource> Resources { get; set; }
        public List<IPMDAR_CustomFieldDefinition> ResourceCustomFieldDefinitions { get; set; }
        public List<IPMDAR_ResourceCustomFieldValue> ResourceCustomFieldValues { get; set; }
        #endregion

        #region Resource Assignment Sections
        public List<IPMDAR_ResourceAssignment> ResourceAssignments { get; set; }
        #endregion

        public SchedulePerformanceDataset()
        {
            ProjectCustomFieldDefinitions = new List<IPMDAR_CustomFieldDefinition>();
            ProjectCustomFieldValues = new List<IPMDAR_ProjectCustomFieldValue>();

            Calendars = new List<IPMDAR_Calendar>();
            CalendarWorkshifts = new List<IPMDAR_CalendarWorkshift>();
            CalendarExceptions = new List<IPMDAR_CalendarException>();

            Tasks = new List<IPMDAR_Task>();
            TaskScheduleData = new List<IPMDAR_TaskScheduleDataRecord>();
            TaskCustomFieldDefinitions = new List<IPMDAR_CustomFieldDefinition>();
            TaskCustomFieldValues = new List<IPMDAR_TaskCustomFieldValue>();
            TaskConstraints = new List<IPMDAR_TaskConstraint>();
            TaskRelationships = new List<IPMDAR_TaskRelationship>();
            TaskOutlineStructure = new List<IPMDAR_TaskOutlineNode>();

            Resources = new List<IPMDAR_Resource>();
            ResourceCustomFieldDefinitions = new List<IPMDAR_CustomFieldDefinition>();
            ResourceCustomFieldValues = new List<IPMDAR_ResourceCustomFieldValue>();

            ResourceAssignments = new List<IPMDAR_ResourceAssignment>();
        }

        public void ExportToJson(DirectoryInfo outputDirectory, Settings.I_IPMDAR_Settings settings)
        {
            // Null members are left out of the output, enums are written by name instead of by
            // number, and DateTime values are written in yyyy-MM-dd form, which drops any time of
            // day.
            var jSettings = new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore };
            jSettings.Converters.Add(new StringEnumConverter());
            jSettings.Converters.Add(new IsoDateTimeConverter() { DateTimeFormat = "yyyy-MM-dd" });
            jSettings.Formatting = Newtonsoft.Json.Formatting.Indented;

            // Create also makes any missing parent folders, so a nested output path does not need
            // to exist beforehand.
            if (!outputDirectory.Exists)
            {
                outputDirectory.Create();
            }

            // Each flag is checked on its own. A section whose flag is off gets no file, and a
            // file of that name left from an earlier run is neither deleted nor replaced. A
            // section that is still null, such as unset DatasetMetadata, is written as the JSON
            // literal null.
            if (settings.CreateDatasetMetadataFile)
            {
                CreateJsonFile(outputDirectory, jSettings, DatasetMetadata, "DatasetMetadata");
            }
            if (settings.CreateSoureceSoftwareMetadataFile)
            {
                CreateJsonFile(outputDirectory, jSettings, SourceSoftwareMetadata, "SourceSoftwareMetadata");
            }
            if (settings.CreateProjectScheduleDataFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ProjectScheduleData, "ProjectScheduleData");
            }
            if (settings.CreateProjectCustomFieldDefinitionsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ProjectCustomFieldDefinitions, "ProjectCustomFieldDefinitions");
            }
            if (settings.CreateProjectCustomFieldValuesFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ProjectCustomFieldValues, "ProjectCustomFieldValues");
            }
            if (settings.CreateCalendarsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, Calendars, "Calendars");
            }
            if (settings.CreateCalendarWorkshiftsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, CalendarWorkshifts, "CalendarWorkshifts");
            }
            if (settings.CreateCalendarExceptionsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, CalendarExceptions, "CalendarExceptions");
            }
            if (settings.CreateTasksFile)
            {
                CreateJsonFile(outputDirectory, jSettings, Tasks, "Tasks");
            }
            if (settings.CreateTaskScheduleDataFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskScheduleData, "TaskScheduleData");
            }
            if (settings.CreateTaskCustomFieldDefinitionsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskCustomFieldDefinitions, "TaskCustomFieldDefinitions");
            }
            if (settings.CreateTaskCustomFieldValuesFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskCustomFieldValues, "TaskCustomFieldValues");
            }
            if (settings.CreateTaskContraintsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskConstraints, "TaskConstraints");
            }
            if (settings.CreateTaskRelationshipsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskRelationships, "TaskRelationships");
            }
            if (settings.CreateTaskOutlineStructureFile)
            {
                CreateJsonFile(outputDirectory, jSettings, TaskOutlineStructure, "TaskOutlineStructure");
            }
            if (settings.CreateResourcesFile)
            {
                CreateJsonFile(outputDirectory, jSettings, Resources, "Resources");
            }
            if (settings.CreateResourceCustomFieldDefinitioinsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ResourceCustomFieldDefinitions, "ResourceCustomFieldDefinitions");
            }
            if (settings.CreateResourceCustomFieldValuesFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ResourceCustomFieldValues, "ResourceCustomFieldValues");
            }
            if (settings.CreateResourceAssignmentsFile)
            {
                CreateJsonFile(outputDirectory, jSettings, ResourceAssignments, "ResourceAssignments");
            }

            // Written on every run, overwriting any earlier marker, even when every section flag
            // is off.
            var fileTypeFile = new FileInfo(Path.Combine(outputDirectory.FullName, "FileType.txt"));
            File.WriteAllText(fileTypeFile.FullName, "IPMDAR_SCHEDULE_PERFORMANCE_DATASET/1.0");
        }

        /// <summary>
        /// Serializes before touching the disk, so a serialization error leaves any earlier file of
        /// the same name in place. On such an error the method returns without a file, and the
        /// caller is not told that the section was skipped.
        /// </summary>
        private void CreateJsonFile(DirectoryInfo outputDir, JsonSerializerSettings jSettings, object obj, string fileName)
        {
            string jsonString;
            try
            {
                jsonString = JsonConvert.SerializeObject(obj, jSettings);
            }
            catch (Exception)
            {

                return;
            }

            var jFile = new FileInfo(Path.Combine(outputDir.FullName, fileName + ".json"));
            if (jFile.Exists)
            {
                jFile.Delete();
            }
            // Write and delete errors, unlike serialization errors, are not caught here; they
            // propagate out of ExportToJson and stop the remaining sections.
            File.WriteAllText(jFile.FullName, jsonString);
        }

        /// <summary>
        /// Any existing workbook of that name is deleted first so the package starts empty. EPPlus
        /// opens an existing file given to ExcelPackage, and adding a sheet whose name is already
        /// present would fail.
        /// </summary>
        public void ExportToExcel(DirectoryInfo outputDirectory, string fileName)
        {
            if (!outputDirectory.Exists)
            {
                outputDirectory.Create();
            }

            // Taken from the Prism container. Its generic AddExcelSheetFromList is called through
            // reflection below because each list's element type is known only at run time.
            var xlHelper = Prism.Ioc.ContainerLocator.Container.Resolve<ISSIExcelHelper>();
            var xlFile = new FileInfo(Path.Combine(outputDirectory.FullName, fileName + ".xlsx"));
            if (xlFile.Exists)
            {
                xlFile.Delete();
            }
            using (ExcelPackage xlPackage = new ExcelPackage(xlFile))
            {
                // Each single object gets a two-column sheet; a null object is skipped and gets no
                // sheet.
                CreateWorksheetFromObject(DatasetMetadata, xlPackage, "DatasetMetadata");
                CreateWorksheetFromObject(SourceSoftwareMetadata, xlPackage, "SourceSoftwareMetadata");
                CreateWorksheetFromObject(ProjectScheduleData, xlPackage, "ProjectScheduleData");

                // Selects the public properties whose current value implements IList, which covers
                // every List<T> section that is not null; a list set to null fails the is check
                // and is left out.
                var listProps = GetType().GetProperties().Where(p => p.GetValue(this) is IList).ToList();
                foreach (var prop in listProps)
                {
                    // Empty lists get no sheet. The element type comes from the property's
                    // declared generic argument and the sheet is named after the property; for
                    // example, Tasks becomes AddExcelSheetFromList<IPMDAR_Task> writing a sheet
                    // named Tasks.
                    if ((prop.GetValue(this) as IList).Count > 0)
                    {
                        typeof(ISSIExcelHelper).GetMethod("AddExcelSheetFromList")
                            .MakeGenericMethod(prop.PropertyType.GetGenericArguments()[0])
                            .Invoke(xlHelper, new object[] { prop.GetValue(this), xlPackage.Workbook, prop.Name });
                    }
                }

                // Writes the workbook to the file given to the package's constructor; the using
                // block then disposes the package.
                xlPackage.Save();
            }
        }

        /// <summary>
        /// Writes one row per public property, with the name in column A and the value's ToString
        /// in column B; null values leave the cell empty. Property index 0 goes to row 1 because
        /// EPPlus cells are 1-based. Any exception from Add or from a property getter makes the
        /// method return null, but a sheet already added before the failure stays in the workbook.
        /// </summary>
        public ExcelWorksheet CreateWorksheetFromObject(object obj, ExcelPackage xlPackage, string workSheetName)
        {
            if (obj == null)
            {
                return null;
            }
            ExcelWorksheet xlWorksheet = null;
            try
            {
                xlWorksheet = xlPackage.Workbook.Worksheets.Add(workSheetName);
                var properties = obj.GetType().GetProperties();
                for (int i = 0; i < properties.Count(); i++)
                {
                    xlWorksheet.Cells[i + 1, 1].Value = properties[i].Name;
                    xlWorksheet.Cells[i + 1, 2].Value = properties[i].GetValue(obj)?.ToString();
                }
            }
            catch (Exception)
            {
                xlWorksheet = null;
            }

            return xlWorksheet;
        }
    }
}
