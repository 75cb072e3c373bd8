/*
 * Gathers every option for one named IPMDAR export profile: nineteen flags choosing which output
 * files to create, the export scope, and child objects for dataset metadata, project, task and
 * resource custom field definitions, task and resource field mappings, and four cross-reference
 * tables. The constructor resolves IAldeTix from Prism's container, derives DirectoryLocation from
 * its install directory and then creates fresh children. Save and SaveAs pass the whole object,
 * with the settings folder name and the profile name, to IAldeTix.SaveSettingsJsonFile.
 * ResetToDefault restores the scalar values and asks each existing child to reset itself rather
 * than replacing it.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Ioc;
using Prism.Mvvm;
using ElvaZa.IPMDAR.Enums;
using ElvaZa.IPMDAR.Models;
using System;

using CyraVik.Common;
using CyraVik.Common.Settings;
using System.IO;
using System.Windows;

namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// JsonIgnore below marks this object for Newtonsoft serialization, where public property names
    /// become the JSON keys by default, so renaming any public property changes the saved format.
    /// </summary>
    public class IPMDAR_Settings : BindableBase, I_IPMDAR_Settings
    {
        /// <summary>
        /// Resolved once in the constructor from Prism's static ContainerLocator rather than
        /// injected; it supplies InstallDirectory for DirectoryLocation and performs the saving in
        /// Save and SaveAs.
        /// </summary>
        private readonly IAldeTix brasatecApp;
        private string name;
        private bool createDatasetMetadataFile;
        private bool createSourceSoftwareMetadataFile;
        private bool createProjectScheduleDataFile;
        private bool createProjectCustomFieldDefinitionsFile;
        private bool createProjectCustomFieldValuesFile;
        private bool createCalendarsFile;
        private bool createCalendarWorkshiftsFile;
        private bool createCalendarExceptionsFile;
        private bool createTasksFile;
        private bool createTaskScheduleDataFile;
        private bool createTaskCustomFieldDefinitionsFile;
        private bool createTaskCustomFieldValuesFile;
        private bool createTaskConstraintsFile;
        private bool createTaskRelationshipsFile;
        private bool createTaskOutlineStructureFile;
        private bool createResourcesFile;
        private bool createResourceCustomFieldDefinitionsFile;
        private bool createResourceCustomFieldValuesFile;
        private bool createResourceAssignmentsFile;
        private IPMDAR_DatasetMetadataModel datasetMetadata;
        private IPMDAR_CustomFieldDefinitionsSettings<MSPBuiltInDocProp> projectCustomFieldDefinitions;
        private IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> taskCustomFieldDefinitions;
        private IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> resourceCustomFieldDefinitions;
        private IPMDAR_TaskSettings taskFieldData;
        private IPMDAR_ResourceSettings resourceFieldData;
        private IPMDAR_ElementsOfCostCrossReferences elementsOfCostCrossReferences;
        private IPMDAR_EVTechniqueCrossReferences earnedValueTechniqueCrossReferences;
        private IPMDAR_TaskSubTypeCrossReferences taskSubTypeCrossReferences;
        private IPMDAR_TaskPlanningLevelIDCrossReferences taskPlanningLevelIDCrossReferences;
        private OperationOption _exportOption;

        /// <summary>
        /// Used both to build DirectoryLocation and as the folder argument passed when saving, so
        /// changing it moves both together.
        /// </summary>
        private const string SETTINGS_FOLDER_NAME = "SPD Settings";
        public event EventHandler AfterReset;

        public string Name { get => name; set => SetProperty(ref name, value); }
        /// <summary>
        /// All nineteen flags are set together by ToggleCreateAllFiles; SetProperty raises
        /// PropertyChanged only when the stored value actually changes.
        /// </summary>
        public bool CreateDatasetMetadataFile { get => createDatasetMetadataFile; set => SetProperty(ref createDatasetMetadataFile, value); }
        public bool CreateSoureceSoftwareMetadataFile { get => createSourceSoftwareMetadataFile; set => SetProperty(ref createSourceSoftwareMetadataFile, value); }
        public bool CreateProjectScheduleDataFile { get => createProjectScheduleDataFile; set => SetProperty(ref createProjectScheduleDataFile, value); }
        public bool CreateProjectCustomFieldDefinitionsFile { get => createProjectCustomFieldDefinitionsFile; set => SetProperty(ref createProjectCustomFieldDefinitionsFile, value); }
        public bool CreateProjectCustomFieldValuesFile { get => createProjectCustomFieldValuesFile; set => SetProperty(ref createProjectCustomFieldValuesFile, value); }
        public bool CreateCalendarsFile { get => createCalendarsFile; set => SetProperty(ref createCalendarsFile, value); }
        public bool CreateCalendarWorkshiftsFile { get => createCalendarWorkshiftsFile; set => SetProperty(ref createCalendarWorkshiftsFile, value); }
        public bool CreateCalendarExceptionsFile { get => createCalendarExceptionsFile; set => SetProperty(ref createCalendarExceptionsFile, value); }
        public bool CreateTasksFile { get => createTasksFile; set => SetProperty(ref createTasksFile, value); }
        public bool CreateTaskScheduleDataFile { get => createTaskScheduleDataFile; set => SetProperty(ref createTaskScheduleDataFile, value); }
        public bool CreateTaskCustomFieldDefinitionsFile { get => createTaskCustomFieldDefinitionsFile; set => SetProperty(ref createTaskCustomFieldDefinitionsFile, value); }
        public bool CreateTaskCustomFieldValuesFile { get => createTaskCustomFieldValuesFile; set => SetProperty(ref createTaskCustomFieldValuesFile, value); }
        public bool CreateTaskContraintsFile { get => createTaskConstraintsFile; set => SetProperty(ref createTaskConstraintsFile, value); }
        public bool CreateTaskRelationshipsFile { get => createTaskRelationshipsFile; set => SetProperty(ref createTaskRelationshipsFile, value); }
        public bool CreateTaskOutlineStructureFile { get => createTaskOutlineStructureFile; set => SetProperty(ref createTaskOutlineStructureFile, value); }
        public bool CreateResourcesFile { get => createResourcesFile; set => SetProperty(ref createResourcesFile, value); }
        public bool CreateResourceCustomFieldDefinitioinsFile { get => createResourceCustomFieldDefinitionsFile; set => SetProperty(ref createResourceCustomFieldDefinitionsFile, value); }
        public bool CreateResourceCustomFieldValuesFile { get => createResourceCustomFieldValuesFile; set => SetProperty(ref createResourceCustomFieldValuesFile, value); }
        public bool CreateResourceAssignmentsFile { get => createResourceAssignmentsFile; set => SetProperty(ref createResourceAssignmentsFile, value); }

        /// <summary>
        /// These are child settings objects. InitializeComponents replaces all of them at
        /// construction, while ResetToDefault keeps these same instances and resets their contents.
        /// </summary>
        public IPMDAR_DatasetMetadataModel DatasetMetadata { get => datasetMetadata; set => SetProperty(ref datasetMetadata, value); }
        public IPMDAR_CustomFieldDefinitionsSettings<MSPBuiltInDocProp> ProjectCustomFieldDefinitions { get => projectCustomFieldDefinitions; set => SetProperty(ref projectCustomFieldDefinitions, value); }
        public IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> TaskCustomFieldDefinitions { get => taskCustomFieldDefinitions; set => SetProperty(ref taskCustomFieldDefinitions, value); }
        public IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> ResourceCustomFieldDefinitions { get => resourceCustomFieldDefinitions; set => SetProperty(ref resourceCustomFieldDefinitions, value); }
        public IPMDAR_TaskSettings TaskFieldData { get => taskFieldData; set => SetProperty(ref taskFieldData, value); }
        public IPMDAR_ResourceSettings ResourceFieldData { get => resourceFieldData; set => SetProperty(ref resourceFieldData, value); }
        public IPMDAR_ElementsOfCostCrossReferences ElementsOfCostCrossReferences { get => elementsOfCostCrossReferences; set => SetProperty(ref elementsOfCostCrossReferences, value); }
        public IPMDAR_EVTechniqueCrossReferences EarnedValueTechniqueCrossReferences { get => earnedValueTechniqueCrossReferences; set => SetProperty(ref earnedValueTechniqueCrossReferences, value); }
        public IPMDAR_TaskSubTypeCrossReferences TaskSubTypeCrossReferences { get => taskSubTypeCrossReferences; set => SetProperty(ref taskSubTypeCrossReferences, value); }
        public IPMDAR_TaskPlanningLevelIDCrossReferences TaskPlanningLevelIDCrossReferences { get => taskPlanningLevelIDCrossReferences; set => SetProperty(ref taskPlanningLevelIDCrossReferences, value); }
        /// <summary>
        /// Sets which tasks are exported; the constructor and ResetToDefault both set it to
        /// SelectedTasks.
        /// </summary>
        public OperationOption ExportOption { get => _exportOption; set => SetProperty(ref _exportOption, value); }

        /// <summary>
        /// Excluded from the JSON, so it is neither saved nor read back; an instance built through
        /// the parameterless constructor keeps the path computed there.
        /// </summary>
        [JsonIgnore] 
        public string DirectoryLocation { get; set; }

        /// <summary>
        /// Example: with InstallDirectory X, DirectoryLocation becomes X\Settings\SPD Settings.
        /// Name is written to its field directly, so no PropertyChanged is raised for it here,
        /// whereas ExportOption goes through its setter.
        /// </summary>
        public IPMDAR_Settings()
        {
            brasatecApp = Prism.Ioc.ContainerLocator.Container.Resolve<IAldeTix>();
            // Path.Combine only joins the parts with separators; the resulting directory is not
            // checked for existence here.
            DirectoryLocation = Path.Combine(brasatecApp.InstallDirectory, "Settings", SETTINGS_FOLDER_NAME);
            name = "None";
            ExportOption = OperationOption.SelectedTasks;
            // InitializeComponents has to run after brasatecApp is set and replaces every child
            // object, so any child reference taken before construction ends is not the one kept.
            InitializeComponents();
        }

        /// <summary>
        /// Sets all nineteen create flags to true, then builds new child objects through the
        /// property setters. The task and resource settings constructors apply their own defaults,
        /// so a fresh profile starts with every child populated.
        /// </summary>
        private void InitializeComponents()
        {
            ToggleCreateAllFiles(true);
            DatasetMetadata = new IPMDAR_DatasetMetadataModel();
            ProjectCustomFieldDefinitions = new IPMDAR_CustomFieldDefinitionsSettings<MSPBuiltInDocProp>();
            TaskFieldData = new IPMDAR_TaskSettings();
            TaskCustomFieldDefinitions = new IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField>();
            ResourceFieldData = new IPMDAR_ResourceSettings();
            ResourceCustomFieldDefinitions = new IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField>();
            ElementsOfCostCrossReferences = new IPMDAR_ElementsOfCostCrossReferences();
            EarnedValueTechniqueCrossReferences = new IPMDAR_EVTechniqueCrossReferences();
            TaskSubTypeCrossReferences = new IPMDAR_TaskSubTypeCrossReferences();
            TaskPlanningLevelIDCrossReferences = new IPMDAR_TaskPlanningLevelIDCrossReferences();
        }

        /// <summary>
        /// Saves under the current Name, which is "None" until a caller renames the profile; the
        /// return value is whatever SaveSettingsJsonFile reports.
        /// </summary>
        public bool Save() => brasatecApp.SaveSettingsJsonFile(this, SETTINGS_FOLDER_NAME, Name);

        /// <summary>
        /// Name is changed before saving so that the serialized object carries the new name; it
        /// stays changed even when the save returns false.
        /// </summary>
        public bool SaveAs(string settingsName)
        {
            Name = settingsName;
            return brasatecApp.SaveSettingsJsonFile(this, SETTINGS_FOLDER_NAME, settingsName);
        }

        /// <summary>
        /// Touches only the nineteen create flags, not the child settings; passing false turns
        /// every file off.
        /// </summary>
        public void ToggleCreateAllFiles(bool create)
        {
            CreateDatasetMetadataFile = create;
            CreateSoureceSoftwareMetadataFile = create;
            CreateProjectScheduleDataFile = create;
            CreateProjectCustomFieldDefinitionsFile = create;
            CreateProjectCustomFieldValuesFile = create;
            CreateCalendarsFile = create;
            CreateCalendarWorkshiftsFile = create;
            CreateCalendarExceptionsFile = create;
            CreateTasksFile = create;
            CreateTaskScheduleDataFile = create;
            CreateTaskCustomFieldDefinitionsFile = create;
            CreateTaskCustomFieldValuesFile = create;
            CreateTaskContraintsFile = create;
            CreateTaskRelationshipsFile = create;
            CreateTaskOutlineStructureFile = create;
            CreateResourcesFile = create;
            CreateResourceCustomFieldDefinitioinsFile = create;
            CreateResourceCustomFieldValuesFile = create;
            CreateResourceAssignmentsFile = create;
        }

        /// <summary>
        /// Resets in place, so children keep their identity and any bindings to them remain
        /// attached. A child property that is null makes the matching call below throw
        /// NullReferenceException. DirectoryLocation is left unchanged.
        /// </summary>
        public void ResetToDefault()
        {
            Name = "None";
            ExportOption = OperationOption.SelectedTasks;

            ToggleCreateAllFiles(true);
            // Each child restores its own defaults; the task and resource settings do so through
            // the same ResetToDefault their constructors run.
            DatasetMetadata.ResetToDefault();
            ProjectCustomFieldDefinitions.ResetToDefault();
            TaskFieldData.ResetToDefault();
            TaskCustomFieldDefinitions.ResetToDefault();
            ResourceFieldData.ResetToDefault();
            ResourceCustomFieldDefinitions.ResetToDefault();
            TaskSubTypeCrossReferences.ResetToDefault();
            TaskPlanningLevelIDCrossReferences.ResetToDefault();
            EarnedValueTechniqueCrossReferences.ResetToDefault();
            ElementsOfCostCrossReferences.ResetToDefault();
        }
    }
}
