using System.ComponentModel;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using CyraVik.Common.Settings;
using ElvaZa.IPMDAR.Models;

namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// The export choices of one named SPD settings profile, as the generator, the exporter and the view models read them.
    /// </summary>
    public interface I_IPMDAR_Settings : INotifyPropertyChanged, IResettable
    {
        string Name { get; set; }
        bool CreateDatasetMetadataFile { get; set; }
        bool CreateSoureceSoftwareMetadataFile { get; set; }
        bool CreateProjectScheduleDataFile { get; set; }
        bool CreateProjectCustomFieldDefinitionsFile { get; set; }
        bool CreateProjectCustomFieldValuesFile { get; set; }
        bool CreateCalendarsFile { get; set; }
        bool CreateCalendarWorkshiftsFile { get; set; }
        bool CreateCalendarExceptionsFile { get; set; }
        bool CreateTasksFile { get; set; }
        bool CreateTaskScheduleDataFile { get; set; }
        bool CreateTaskCustomFieldDefinitionsFile { get; set; }
        bool CreateTaskCustomFieldValuesFile { get; set; }
        bool CreateTaskContraintsFile { get; set; }
        bool CreateTaskRelationshipsFile { get; set; }
        bool CreateTaskOutlineStructureFile { get; set; }
        bool CreateResourcesFile { get; set; }
        bool CreateResourceCustomFieldDefinitioinsFile { get; set; }
        bool CreateResourceCustomFieldValuesFile { get; set; }
        bool CreateResourceAssignmentsFile { get; set; }
        IPMDAR_DatasetMetadataModel DatasetMetadata { get; set; }
        IPMDAR_CustomFieldDefinitionsSettings<MSPBuiltInDocProp> ProjectCustomFieldDefinitions { get; set; }
        IPMDAR_CustomFieldDefinitionsSettings<PjField> TaskCustomFieldDefinitions { get; set; }
        IPMDAR_CustomFieldDefinitionsSettings<PjField> ResourceCustomFieldDefinitions { get; set; }
        IPMDAR_TaskSettings TaskFieldData { get; set; }
        IPMDAR_ResourceSettings ResourceFieldData { get; set; }
        IPMDAR_ElementsOfCostCrossReferences ElementsOfCostCrossReferences { get; set; }
        IPMDAR_EVTechniqueCrossReferences EarnedValueTechniqueCrossReferences { get; set; }
        IPMDAR_TaskSubTypeCrossReferences TaskSubTypeCrossReferences { get; set; }
        IPMDAR_TaskPlanningLevelIDCrossReferences TaskPlanningLevelIDCrossReferences { get; set; }
        OperationOption ExportOption { get; set; }
        string DirectoryLocation { get; set; }
        bool Save();
        bool SaveAs(string settingsName);
        void ToggleCreateAllFiles(bool create);
    }
}
