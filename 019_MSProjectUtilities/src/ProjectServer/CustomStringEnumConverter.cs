/*
 * Serializes enums as their integer value and reads them back from either a member name or an
 * integer. The JsonConverter attributes on MSPEnterpriseFieldModel's EntityType and DataType
 * properties select this converter.
 */
using Newtonsoft.Json;
using System;

namespace MSProjectUtilities.ProjectServer
{
    public class CustomStringEnumConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return objectType == typeof(Enum);
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            // The CLR type name of the token's value picks the branch: "string" for JSON text,
            // "int64" or "int32" for JSON integers.
            String valueType = reader.Value.GetType().Name.ToString().ToLower();

            switch (valueType)
            {
                case "string":
                    string sValue = (string)reader.Value;
                    // Name matching ignores case, so "task" and "Task" give the same member.
                    return Enum.Parse(objectType, sValue, true);

                case "int64":
                case "int32":
                    // An integer is accepted only if it equals a defined member's value; for
                    // example, 7 with no member valued 7 falls through to return null.
                    foreach (Object o in Enum.GetValues(objectType))
                    {
                        if ((int)o == int.Parse(reader.Value.ToString()))
                            return Enum.ToObject(objectType, (int)o);
                    }
                    break;
            }

            return null;   
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            // The boxed enum is unboxed as int, so the number is written, not the member name.
            int eValue = (int)value;

            writer.WriteValue(eValue);
        }
    }
}
