using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;


namespace TalteRo.ScheduleHealth.General
{
    /// <summary>
    /// Reads any IScheduleAudit from JSON by building the concrete audit through
    /// ScheduleHealthFactory first, then filling its properties from the same object.
    /// </summary>
    public class ScheduleAuditJsonConverter : JsonConverter
    {
        /// <summary>
        /// Writing is turned off so serialization falls back to the default writer for the concrete
        /// type.
        /// </summary>
        public override bool CanWrite
        {
            get
            {
                // this indicates whether the converter should write JSON (serialize)
                return false;
            }
        }

        public override bool CanRead
        {
            get
            {
                // this instructs the converter to read JSON (deserialize)
                return true;
            }
        }


        /// <summary>
        /// Tell the serializer which type can be read
        /// </summary>
        /// <param name="objectType"></param>
        /// <returns>true if the converter is allowed to convert the class</returns>
        public override bool CanConvert(Type objectType)
        {
            // Only the interface type matches; concrete audit types are read by the default
            // serializer, which keeps Populate from calling back into this converter.
            return objectType == typeof(IScheduleAudit);
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new InvalidOperationException("Use default serialization.");
        }


        /// <summary>
        /// The JSON must carry an integer "AuditType"; each kind also needs its own second integer
        /// ("InspectionObject", "BuiltInAuditType" or "DCMAAuditType"), or the cast throws on a
        /// missing token.
        /// </summary>
        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            // The whole object is buffered so it can be read twice: once to pick the type, once to
            // populate it.
            JObject jo = JObject.Load(reader);
            IScheduleAudit result = null;

            //setup an enumerator to iterate through properties - it is cheaper than indexing into the data element by element
            IJEnumerable<JToken> properties = jo.Values();
            JToken t = properties.FirstOrDefault(x => x.Path.Equals("AuditType"));
            AuditType at = (AuditType)t.Value<int>();
            switch (at)
            {

                // This branch reads the stored "InspectionObject" token before creating the audit.
                case AuditType.UserDefined:
                    //User-Defined audits are the only time we don't automatically create criteria in the factory
                    t = properties.FirstOrDefault(x => x.Path.Equals("InspectionObject"));
                    result = ScheduleHealthFactory.CreateUserDefinedAudit((InspectionObjectType)t.Value<int>(), new List<SSIAuditCriteria>());
                    break;
                case AuditType.BRASATECBuiltIn:
                    t = properties.FirstOrDefault(x => x.Path.Equals("BuiltInAuditType"));
                    result = ScheduleHealthFactory.CreateBRASATECBuiltInAudit((Integrity.BRASATECBuiltInAuditType)t.Value<int>());
                    break;
                case AuditType.DCMA:
                    t = properties.FirstOrDefault(x => x.Path.Equals("DCMAAuditType"));
                    result = ScheduleHealthFactory.CreateDCMAAudit((DCMA.DCMAAuditType)t.Value<int>());
                    break;

            }

            // An AuditType value with no case leaves result null, and Populate is then handed a
            // null target.
            serializer.Populate(jo.CreateReader(), result);

            return result;
        }
    }
}
