/*
 * Holds one enterprise field as a bindable row that notifies the UI of changes. Its attributes set
 * the EPPlus table column order and headers and the JSON property names. EntityType and DataType
 * go through CustomStringEnumConverter, so they are written as numbers and read from either a name
 * or a number. FromMSPEnterpriseField copies an IMSPEnterpriseField into a new model.
 */
using MSProjectUtilities.Fields;
using Newtonsoft.Json;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System;

namespace MSProjectUtilities.ProjectServer
{
    public class MSPEnterpriseFieldModel : BindableBase
    {
        private string fieldName;



        [EpplusTableColumn(Header = "Field Name", Order = 1)]
        [JsonProperty(PropertyName = "Field Name")]
        public string FieldName
        {
            get { return fieldName; }
            // SetProperty stores the value and raises PropertyChanged only when the new value
            // differs from the current one.
            set { SetProperty(ref fieldName, value); }
        }

        /// <summary>
        /// Starts as an empty string rather than null.
        /// </summary>
        private string department = "";
        [EpplusTableColumn(Order = 2)]
        public string Department
        {
            get
            {
                return department;
            }

            set
            {
                SetProperty(ref department, value);
            }
        }

        private MSPEntityType entityType;
        [EpplusTableColumn(Header = "Entity Type", Order = 3)]
        [JsonProperty(PropertyName = "Entity Type")]
        [JsonConverter(typeof(CustomStringEnumConverter))]
        public MSPEntityType EntityType
        {
            get { return entityType; }
            set { SetProperty(ref entityType, value); }
        }

        private EnterpriseFieldDataType dataType;
        [EpplusTableColumn(Header = "Data Type", Order = 4)]
        [JsonProperty(PropertyName = "Data Type")]
        [JsonConverter(typeof(CustomStringEnumConverter))]
        public EnterpriseFieldDataType DataType
        {
            get { return dataType; }
            set { SetProperty(ref dataType, value); }
        }

        public static MSPEnterpriseFieldModel FromMSPEnterpriseField(IMSPEnterpriseField ef)
        {
            if (ef != null)
            {
                return new MSPEnterpriseFieldModel
                {
                    FieldName = ef.Name,
                    Department = ef.Department,
                    EntityType = ef.EntityType,
                    DataType = (EnterpriseFieldDataType)ef.DataType
                };
            }

            // A null source yields null instead of an empty model.
            return null;
        }
    }
}
