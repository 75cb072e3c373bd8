/*
 * Bundles what an export works from: per-view export flags, task and resource settings, two custom
 * field definition settings typed by the Project interop PjField enum, and the dataset metadata.
 * The constructor fills every member except ViewsMetaData, which stays null until a caller assigns
 * it.
 */
using System.Threading.Tasks;

namespace ElvaZa.IPMDAR.Models
{
    public class ViewMedataData
    {
        public string ViewName { get; set; }
        public bool IsToExport { get; set; }

    }

    public class IPMDAR_ExportAggregatorModel {

        public IPMDAR_ExportAggregatorModel()
        {
            Initialize();
        }

        public ViewMedataData[] ViewsMetaData {get;set;}
        public Settings.IPMDAR_TaskSettings Task { get; set; }
        public Settings.IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> TaskCustomFieldDefinitions { get; set; }
        public Settings.IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField> ResourceCustomFieldDefinitions { get; set; }
        public Settings.IPMDAR_ResourceSettings ResourceAssignments { get; set; }
        public IPMDAR_DatasetMetadataModel DatasetMetadata { get; set; }


        private void Initialize()
        {
            Task = new ElvaZa.IPMDAR.Settings.IPMDAR_TaskSettings();
            TaskCustomFieldDefinitions = new IPMDAR.Settings.IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField>();
            ResourceCustomFieldDefinitions = new IPMDAR.Settings.IPMDAR_CustomFieldDefinitionsSettings<Microsoft.Office.Interop.MSProject.PjField>();
            ResourceAssignments = new IPMDAR.Settings.IPMDAR_ResourceSettings();
            // Creating the metadata model runs its reset, so building this aggregator also needs
            // the container to resolve IMSPApp.
            DatasetMetadata = new IPMDAR_DatasetMetadataModel();

        }

        
    }
}
