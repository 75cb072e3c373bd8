/*
 * Builds a flat summary of a Project Server CustomField: its name, a mapped data type, an entity
 * kind and a department. FromPWACustomField copies these values, and GetDataTypeFromFieldType
 * translates the server's field type into the local enum.
 */
using Microsoft.ProjectServer.Client;
using Newtonsoft.Json;
using System;

namespace MSProjectUtilities.ProjectServer
{

    public class EnterpriseFieldDetails
    {
        public String Name { get; set; }
        public MSPFieldDataType DataType { get; set; }
        public Guid DepartmentID { get; set; }
        public MSPEntityType Entity { get; set; }

        /// <summary>
        /// Returns null when cf is null, so callers must check the result.
        /// </summary>
        public static EnterpriseFieldDetails FromPWACustomField(CustomField cf)
        {
            if (cf == null)
                return null;

            EnterpriseFieldDetails fieldDetails = new EnterpriseFieldDetails();
            fieldDetails.Name = cf.Name;
            fieldDetails.DataType = GetDataTypeFromFieldType(cf.FieldType);

            // The entity kind comes from the name of cf.EntityType. The comparison is
            // case-sensitive, and any name other than exactly "Task" or "Resource" becomes
            // Project.
            String et = cf.EntityType.Name;

            if (et == "Task")
                fieldDetails.Entity = MSPEntityType.Task;
            else if (et == "Resource")
                fieldDetails.Entity = MSPEntityType.Resource;
            else
                fieldDetails.Entity = MSPEntityType.Project;

            // An exception while reading DepartmentId is swallowed. DepartmentID then keeps its
            // default value, and the other properties are still returned.
            try
            {
                fieldDetails.DepartmentID = cf.DepartmentId;
            }
            catch (Exception)
            {
                // ignore
            }

            return fieldDetails;
        }


        /// <summary>
        /// Each listed CustomFieldType maps to the matching MSPFieldDataType, and FINISHDATE
        /// becomes Finish. Any type not listed falls back to Text through dataType.
        /// </summary>
        private static MSPFieldDataType GetDataTypeFromFieldType(CustomFieldType fieldType)
        {
            MSPFieldDataType dataType = MSPFieldDataType.Text;

            switch (fieldType)
            {
                case CustomFieldType.COST:
                    return MSPFieldDataType.Cost;
                case CustomFieldType.DATE:
                    return MSPFieldDataType.Date;
                case CustomFieldType.FINISHDATE:
                    return MSPFieldDataType.Finish;
                case CustomFieldType.DURATION:
                    return MSPFieldDataType.Duration;
                case CustomFieldType.FLAG:
                    return MSPFieldDataType.Flag;
                case CustomFieldType.NUMBER:
                    return MSPFieldDataType.Number;
                case CustomFieldType.TEXT:
                    return MSPFieldDataType.Text;
            }

            return dataType;
        }
    }
}
